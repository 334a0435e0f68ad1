' Provides the image content element of the editor. The picture path is kept as the first entry of
' the inherited BinData list, edited in a GUI.frmImg form and rendered as an HTML img tag whose id
' is Name. GetCreateForm builds the form and fills it from BinData. ClosingCreateForm clears that
' same form's preview, so it needs GetCreateForm to have run first.
Imports CommBase
Imports PluginInterface
Namespace CommLearning.Editor.Elements
    Friend NotInheritable Class img
        Inherits ElementBase
        Private _Name As String = "Inhalte\Bild"
        Private _Vis As Boolean
        ''' <summary>
        ''' Form built by the latest GetCreateForm call; ClosingCreateForm works on this instance.
        ''' </summary>
        Private CFrm As GUI.frmImg
        Public Overrides ReadOnly Property Highlander() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides Sub ClosingCreateForm()
            CFrm.picPrev.Image = Nothing
        End Sub

        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Fügt ein Bild ein."
            End Get
        End Property

        Public Overrides Function GetCreateForm() As SolbeLio.CommTeaching.Docking.DockChild
            CFrm = New GUI.frmImg(Me)
            ' With no stored entry the form opens with an empty path and no preview.
            If BinData.Count > 0 Then
                CFrm.txtPath.Text = BinData.GetByIndex(0).ToString
                CFrm.ShowingForm(BinData.GetByIndex(0).ToString)
            End If
            Return CFrm
        End Function

        Public Overrides ReadOnly Property MustBeAloneOnPage() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides ReadOnly Property MustBeFirstOnPage() As Boolean
            Get
                Return False
            End Get

        End Property


        Public Overrides ReadOnly Property MustBeLastOnPage() As Boolean
            Get
                Return False
            End Get
        End Property

        Public Overrides Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal value As String)
                _Name = value
            End Set
        End Property

        Public Overrides Property Settings() As Byte()
            Get

            End Get
            Set(ByVal value As Byte())
                If value Is Nothing Then

                End If
            End Set
        End Property

        Public Overrides ReadOnly Property Tag() As String
            Get
                Return "img"
            End Get
        End Property

        Public Overrides Function CreateInstance() As ElementBase
            Return New img
        End Function

        Public Overrides Property Visible() As Boolean
            Get
                Return _Vis
            End Get
            Set(ByVal value As Boolean)
                _Vis = value
            End Set
        End Property

        Public Overrides Function GetTag(ByVal IsPreview As Boolean, ByVal IsWBT As Boolean) As String
            ' Only exactly one BinData entry produces the image tag. Zero or several entries
            ' produce a red German notice paragraph saying no picture was chosen.
            If BinData.Count = 1 Then
                Return "<img id=""" & Name & """ src=""" & BinData.GetByIndex(0).ToString & """>"
            Else
                Return "<p style=""color:#ff0000"">Sie haben kein Bild ausgew&auml;hlt.</p>"
            End If
        End Function

        Public Overrides ReadOnly Property HasChanged() As Boolean
            Get
                ' Fixed at True, so callers treat the element as modified every time they ask.
                Return True
            End Get
        End Property
    End Class
End Namespace
