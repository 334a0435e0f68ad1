' Stores key/value pairs in two parallel ArrayLists, where the key at a position belongs to the
' value at the same position, and exposes them through IDictionary plus index-based helpers. Each
' method that adds or removes entries does so in both lists at the same index, which keeps the
' pairs aligned. Add never checks for an existing key, lookups scan linearly, and key-based
' lookups act on the first match. Enumeration goes through the nested DictionaryEnumerator, which
' reads the live lists by position rather than a snapshot.
Namespace Extensions.Collections
	''' <summary>
	''' Class representing a list, similar to the Dictionary class.
	''' </summary>
	Public Class List
		Implements IDictionary
		'Created Using A System.Collections.ArrayList for the heavy
		'work
		Private _Keys As New ArrayList()
		''' <summary>
		''' Must stay the same length as _Keys, because Count reports only _Keys.Count and the
		''' enumerator and GetByIndex rely on matching positions.
		''' </summary>
		Private _Values As New ArrayList

        ''' <summary>
        ''' The key is not checked against existing keys, so the same key can appear twice; Item,
        ''' Remove and IndexOfKey then only reach the first copy.
        ''' </summary>
        Public Overloads Sub Add(ByVal key As Object, ByVal value As Object) Implements IDictionary.Add
			'Add Items To Both ArrayLists
			_Keys.Add(key)
			_Values.Add(value)
        End Sub

        Public Overridable Overloads Sub Clear() Implements IDictionary.Clear
            'Remove All Items From Both ArrayLists
            _Keys.Clear()
            _Values.Clear()
        End Sub

        Public ReadOnly Property Values() As ICollection Implements IDictionary.Values
            Get
                ' Returns the live ArrayList, not a copy, so a caller that adds or removes through
                ' it must do the same to Keys to keep the pairs aligned.
                Return _Values
            End Get
        End Property

        Public Function Clone() As List
            Dim tmp As New List()
            Dim tmpObj As Object
            ' The clone gets its own ArrayLists holding the same element references, so adding or
            ' removing on the clone leaves this list untouched while the key and value objects
            ' stay shared.
            Dim x As New ArrayList
            Dim v As New ArrayList

            'Cycle through both lists and fill the copies
            For Each tmpObj In _Keys
                x.Add(tmpObj)
            Next

            For Each tmpObj In _Values
                v.Add(tmpObj)
            Next

            tmp._Keys = x
            tmp._Values = v

            Return tmp
        End Function

        Public Function Contains(ByVal key As Object) As Boolean Implements IDictionary.Contains
			'Return Result: Contains From Underlying ArrayList
			Contains = _Keys.Contains(key)
        End Function

        Public Function ContainsKey(ByVal key As Object) As Boolean
			'Return Result: Contains From Underlying ArrayList
			ContainsKey = _Keys.Contains(key)
        End Function

        Public Sub CopyTo(ByVal array As System.Array, ByVal index As Integer) Implements System.Collections.IDictionary.CopyTo
			'Copying is not supported
			Throw New NotImplementedException
        End Sub

        Public Function GetKey(ByVal index As Integer) As Object
			'Return Underlying Key At Given Index
			GetKey = _Keys(index)
        End Function

        Public ReadOnly Property Count() As Integer Implements System.Collections.IDictionary.Count
            Get
				'Return Underlying Count
				Count = _Keys.Count
            End Get
        End Property

		Public Function GetValueEnumerator() As System.Collections.IEnumerator
			'Return Value Enumerator By Getting Values From Underlying _Values
			Return _Values.GetEnumerator
		End Function
        Public ReadOnly Property IsFixedSize() As Boolean Implements System.Collections.IDictionary.IsFixedSize
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property IsReadOnly() As Boolean Implements System.Collections.IDictionary.IsReadOnly
            Get
                Return False
            End Get
        End Property

        Public ReadOnly Property IsSynchronized() As Boolean Implements System.Collections.IDictionary.IsSynchronized
            Get
                Return False
            End Get
        End Property

        Default Public Property Item(ByVal key As Object) As Object Implements System.Collections.IDictionary.Item
            Get
				' IndexOf compares with Equals; a missing key yields Nothing, which looks the same
				' as a stored Nothing value.
				Dim Index As Integer = _Keys.IndexOf(key)
				If Index > -1 Then
					Item = _Values(Index)
				Else
					Item = Nothing
				End If
            End Get
            Set(ByVal Value As Object)
				Dim Index As Integer = _Keys.IndexOf(key)
				' A missing key is ignored rather than added, so new pairs can only enter through
				' Add.
				If Index = -1 Then
					Exit Property
				Else
					_Values(Index) = Value
				End If
            End Set
        End Property

        Public ReadOnly Property SimpleValueCollections() As ArrayList
            Get
                Return _Values
            End Get
        End Property

        Public ReadOnly Property SimpleKeyCollection() As ArrayList
            Get
                Return _Keys
            End Get
        End Property

        Public ReadOnly Property Keys() As System.Collections.ICollection Implements System.Collections.IDictionary.Keys
            Get
                Return _Keys
            End Get
        End Property

        Public Sub Remove(ByVal key As Object) Implements System.Collections.IDictionary.Remove
			' Only the first pair with this key is removed; a missing key leaves both lists
			' unchanged.
			Dim Index As Integer = _Keys.IndexOf(key)
			If Index > -1 Then
				_Keys.RemoveAt(Index)
				_Values.RemoveAt(Index)
			End If
        End Sub

        ''' <summary>
        ''' An index outside 0 to Count-1 makes ArrayList throw on the first RemoveAt, before either
        ''' list changes.
        ''' </summary>
        Public Sub RemoveAt(ByVal index As Integer)
			_Keys.RemoveAt(index)
			_Values.RemoveAt(index)
        End Sub

        Public ReadOnly Property SyncRoot() As Object Implements System.Collections.IDictionary.SyncRoot
            Get
                ' The list itself serves as the lock object; IsSynchronized is False, so code
                ' sharing it across threads must lock on it.
                Return Me
            End Get
        End Property

		Public Overloads Function GetEnumerator() As System.Collections.IDictionaryEnumerator Implements System.Collections.IDictionary.GetEnumerator
			GetEnumerator = New DictionaryEnumerator(Me)
		End Function

		''' <summary>
		''' Maps the plain IEnumerable contract onto the dictionary enumerator, so For Each over a
		''' List yields DictionaryEntry items.
		''' </summary>
		Private Function GetPlainEnumerator() As System.Collections.IEnumerator Implements System.Collections.IEnumerable.GetEnumerator
			Return GetEnumerator()
		End Function

		Public Class DictionaryEnumerator
			Implements System.Collections.IDictionaryEnumerator
			Private _MyList As List
			Private CurIndex As Integer
            Public Sub New(ByVal MyList As List)
                _MyList = MyList
                ' Starts before the first pair; Entry, Key and Value read at CurIndex, so reading
                ' them before the first MoveNext indexes -1 and ArrayList throws.
                CurIndex = -1
            End Sub
            Public ReadOnly Property Entry() As System.Collections.DictionaryEntry Implements System.Collections.IDictionaryEnumerator.Entry
                Get
                    Return New DictionaryEntry(_MyList._Keys(CurIndex), _MyList._Values(CurIndex))
                End Get
            End Property

            Public ReadOnly Property Current() As Object Implements System.Collections.IEnumerator.Current
				Get
					Return Entry
				End Get
			End Property
			Public ReadOnly Property Key() As Object Implements System.Collections.IDictionaryEnumerator.Key
				Get
					Return _MyList._Keys(CurIndex)
				End Get
			End Property

			Public Function MoveNext() As Boolean Implements System.Collections.IEnumerator.MoveNext
				' With Count 3, CurIndex moves -1 to 0 to 1 to 2 and returns True three times,
				' then stays at 2 and returns False. Count is read on every call, so removing
				' pairs during a loop shifts which pair comes next.
				If CurIndex < _MyList.Count - 1 Then
					CurIndex += 1
					Return True
				Else
					Return False
				End If
			End Function

			Public Sub Reset() Implements System.Collections.IEnumerator.Reset
				CurIndex = -1
			End Sub

			Public ReadOnly Property Value() As Object Implements System.Collections.IDictionaryEnumerator.Value
				Get
					Return _MyList._Values(CurIndex)
				End Get
			End Property
		End Class
        Public Function GetByIndex(ByVal Index As Integer) As Object
            'Return Value At Index
            GetByIndex = _Values(Index)
        End Function
        ''' <summary>
        ''' Returns the first position whose value Equals the argument, or -1, usable with GetKey
        ''' and GetByIndex.
        ''' </summary>
        Public Function IndexOfValue(ByVal Value As Object) As Integer
            'Return Index Of Value
            IndexOfValue = _Values.IndexOf(Value)
        End Function
        Public Function IndexOfKey(ByVal key As Object) As Integer
            'Return Index Of key
            IndexOfKey = _Keys.IndexOf(key)
        End Function
        Public Function ContainsValue(ByVal value As Object) As Boolean
            'Return Result: Contains From Underlying ArrayList
			ContainsValue = _Values.Contains(value)
		End Function
    End Class
End Namespace
