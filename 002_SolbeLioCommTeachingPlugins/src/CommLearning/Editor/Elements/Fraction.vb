' Represents a fraction of two integers and provides arithmetic, reduction and comparison. The
' properties are read-only, but FindMainDenominator and Shorten rewrite the private fields in
' place. Add and Subtract clone their operands and bring the clones to a common denominator with
' the two-fraction FindMainDenominator before combining them. Multiply and Divide multiply the
' parts directly. Each arithmetic result passes through Shorten before it is returned, and
' CompareTo orders fractions through the Decimal property.
Imports System.Math

Namespace CommLearning.Editor.Elements

    Public Class Fraction
        Implements IComparable


        ''' <summary>
        ''' Only a zero denominator is rejected; signs are kept as given and the parts are not
        ''' reduced, so 2/4 stays 2/4 until Shorten is called.
        ''' </summary>
        Sub New(ByVal Numerator As Integer, ByVal Denominator As Integer)

            If Denominator = 0 Then
                Throw New ArgumentException("Denominator cannot be zero.")
            End If

            _Numerator = Numerator
            _Denominator = Denominator

        End Sub


        Private _Denominator As Integer
        Private _Numerator As Integer

        ReadOnly Property Denominator() As Integer
            Get
                Return _Denominator
            End Get
        End Property

        Readonly Property Numerator() As Integer
            Get
                Return _Numerator
            End Get
        End Property


        Public Function Clone() As Fraction

            Return New Fraction(_Numerator, _Denominator)

        End Function

        ''' <summary>
        ''' Returns the plain ratio, not a value scaled by 100: 1/4 gives 0.25.
        ''' </summary>
        Public Function GetPercentage() As Single

            Return _Numerator / _Denominator

        End Function

        Public Function FindMainDenominator(ByVal SecondFraction As Fraction) As Integer

            Return FindMainDenominator(Me, SecondFraction)

        End Function

        ''' <summary>
        ''' Rewrites both arguments in place to a shared reduced denominator and returns it. For 1/2
        ''' and 1/4, cross-multiplying gives 4/8 and 2/8, dividing by 2 gives 2/4 and 1/4, and no
        ''' later divisor fits all three numbers, so 4 is returned.
        ''' </summary>
        Public Shared Function FindMainDenominator(ByVal Frac1 As Fraction, ByVal Frac2 As Fraction) As Integer

            Dim MainDenominator As Integer
            Dim StillFound As Boolean
            Dim I As Integer

            MainDenominator = Frac1.Denominator * Frac2.Denominator

            Frac1._Numerator = Frac1.Numerator * Frac2.Denominator
            Frac2._Numerator = Frac2.Numerator * Frac1.Denominator

            Frac1._Denominator = MainDenominator
            Frac2._Denominator = MainDenominator

            StillFound = True

            Do While StillFound
                StillFound = False

                For I = 2 To MainDenominator
                    If (Frac1._Numerator Mod I) = 0 AndAlso (Frac2._Numerator Mod I) = 0 AndAlso (MainDenominator Mod I = 0) Then

                        Frac1._Numerator \= I
                        Frac2._Numerator \= I

                        MainDenominator \= I

                        Frac1._Denominator \= I
                        Frac2._Denominator \= I

                        StillFound = True
                        Exit For
                    End If

                Next
            Loop

            Return MainDenominator

        End Function

        ''' <summary>
        ''' Divides numerator and denominator by their smallest common factor until none is left:
        ''' 6/8 becomes 3/4. The divisor range runs from 2 to _Denominator, so no reduction happens
        ''' when the denominator is below 2.
        ''' </summary>
        Public Sub Shorten()

            Dim StillFound As Boolean = True
            Dim I As Integer

            Do While StillFound
                StillFound = False

                For I = 2 To _Denominator
                    If (_Numerator Mod I) = 0 AndAlso (_Denominator Mod I = 0) Then

                        _Numerator \= I

                        _Denominator \= I

                        StillFound = True
                        Exit For
                    End If

                Next
            Loop

        End Sub

        ''' <summary>
        ''' Array form of the common-denominator step, again mutating every element. At least two
        ''' fractions are required. For {1/2, 1/4} the product 8 gives 4/8 and 2/8, dividing by 2
        ''' gives 2/4 and 1/4, and 4 is returned.
        ''' </summary>
        Public Shared Function FindMainDenominator(ByVal Fractions() As Fraction) As Integer

            Dim MainDenominator As Integer
            Dim StillFound As Boolean = True
            Dim I As Integer
            Dim X As Integer

            Dim J As Integer

            If (Fractions Is Nothing) OrElse (Fractions.Length < 2) Then
                Throw New Exception("Fractions is nothing or its size is too less.")
            End If

            MainDenominator = 1

            For I = 0 To Fractions.Length - 1
                MainDenominator *= Fractions(I).Denominator
            Next

            For I = 0 To Fractions.Length - 1
                Fractions(I)._Numerator *= (MainDenominator \ Fractions(I)._Denominator)
                Fractions(I)._Denominator = MainDenominator
            Next

            Do While StillFound
                StillFound = False

                ' Inside the loop, StillFound ends up True only when X divides the numerator and
                ' denominator of every fraction; the first fraction that fails clears it and stops
                ' the scan.
                For X = 2 To MainDenominator
                    For I = 0 To Fractions.Length - 1

                        If ((Fractions(I).Denominator Mod X) = 0) AndAlso (Fractions(I).Numerator Mod X = 0) Then
                            StillFound = True
                        Else
                            StillFound = False
                            Exit For
                        End If

                    Next

                    If StillFound Then
                        For J = 0 To Fractions.Length - 1
                            Fractions(J)._Denominator \= X
                            Fractions(J)._Numerator \= X
                        Next

                        MainDenominator \= X
                        Exit For
                    End If
                Next
            Loop

            Return MainDenominator

        End Function

        ''' <summary>
        ''' The "/" operator divides in Double, and that result is converted to Decimal.
        ''' </summary>
        Public ReadOnly Property [Decimal]() As [Decimal]
            Get
                Return Me.Numerator / Me.Denominator
            End Get
        End Property

        ''' <summary>
        ''' Returns 1 when obj has the larger value, so a sort through this method puts larger
        ''' fractions first. An obj that is not a Fraction fails the cast, and Nothing fails on the
        ''' Decimal access.
        ''' </summary>
        Public Function CompareTo(ByVal obj As Object) As Integer Implements IComparable.CompareTo

            If (CType(obj, Fraction).Decimal > Me.Decimal) Then
                Return 1
            ElseIf (CType(obj, Fraction).Decimal < Me.Decimal) Then
                Return -1
            Else
                Return 0
            End If

        End Function

        Public Shared Function Add(ByVal Frac1 As Fraction, ByVal Frac2 As Fraction) As Fraction

            ' Clones are needed because FindMainDenominator overwrites its arguments; for 1/2 +
            ' 1/4 the clones become 2/4 and 1/4, and the result 3/4 is already fully reduced.
            Dim NewFrac1 As Fraction = Frac1.Clone()
            Dim NewFrac2 As Fraction = Frac2.Clone()
            FindMainDenominator(NewFrac1, NewFrac2)
            Add = New Fraction(NewFrac1.Numerator + NewFrac2.Numerator, NewFrac2.Denominator)
            Add.Shorten()

        End Function

        Public Shared Function Subtract(ByVal Frac1 As Fraction, ByVal Frac2 As Fraction) As Fraction

            Dim NewFrac1 As Fraction = Frac1.Clone()
            Dim NewFrac2 As Fraction = Frac2.Clone()
            FindMainDenominator(NewFrac1, NewFrac2)
            Subtract = New Fraction(NewFrac1.Numerator - NewFrac2.Numerator, NewFrac2.Denominator)
            Subtract.Shorten()

        End Function

        Public Shared Function Multiply(ByVal Frac1 As Fraction, ByVal Frac2 As Fraction) As Fraction

            Multiply = New Fraction(Frac1.Numerator * Frac2.Numerator, Frac1.Denominator * Frac2.Denominator)
            Multiply.Shorten()

        End Function


        Public Shared Function Divide(ByVal Frac1 As Fraction, ByVal Frac2 As Fraction) As Fraction

            ' Division multiplies by the reciprocal; a Frac2 with numerator 0 yields a zero
            ' denominator, so the constructor throws ArgumentException.
            Divide = New Fraction(Frac1.Numerator * Frac2.Denominator, Frac1.Denominator * Frac2.Numerator)
            Divide.Shorten()

        End Function
    End Class

End Namespace
