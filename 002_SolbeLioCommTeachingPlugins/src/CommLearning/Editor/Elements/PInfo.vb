' Edits the current unit's page properties in a frmPInfo panel: a description, an optional visit
' limit and a path taken from BinData. GetCreateForm copies the values from CurrentUnit into the
' panel, and ClosingCreateForm hands this element back to the panel. The element emits no markup
' and never reports a change.
Option Strict On
Imports SolbeLio.CommTeaching.Docking
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Editor.Elements.GUI

Namespace CommLearning.Editor.Elements
    Public Class PInfo
        Inherits ElementBase

        Dim PIFrm As frmPInfo

        Dim _Changed As Boolean

        Public Overloads Overrides Sub ClosingCreateForm()
            If PIFrm IsNot Nothing Then PIFrm.ClosingForm(Me)
        End Sub

        Public Overloads Overrides Function CreateInstance() As ElementBase
            Return New PInfo()
        End Function

        Public Overloads Overrides ReadOnly Property Description() As String
            Get
                Return "Stellt die Eigenschaften der Seite ein."
            End Get
        End Property

        Public Overloads Overrides Function GetCreateForm() As DockChild
            PIFrm = New frmPInfo()
            PIFrm.txtDesc.Text = CurrentUnit.Description
            ' A MaxVisitCount of zero means no limit, so the check box is cleared and the limit
            ' control is disabled.
            PIFrm.chkLimitUse.Checked = CurrentUnit.MaxVisitCount <> 0

            PIFrm.UseLimit.Enabled = CurrentUnit.MaxVisitCount <> 0
            If PIFrm.UseLimit.Enabled Then
                ' Any exception from converting the count or assigning it to the control is
                ' swallowed, and the control keeps its previous value.
                Try
                    PIFrm.UseLimit.Value = CInt(CurrentUnit.MaxVisitCount)
                Catch
                End Try
            End If

            ' Only the first BinData entry is shown as the path; when there are none the field is
            ' cleared.
            If BinData.Count > 0 Then
                PIFrm.txtPath.Text = BinData.GetByIndex(0).ToString()
            Else
                PIFrm.txtPath.Text = ""
            End If

            Return PIFrm
        End Function

        Public Overloads Overrides Function GetTag(ByVal IsPreview As Boolean, ByVal IsWBT As Boolean) As String
            ' Adds nothing to the page HTML.
            Return ""
        End Function

        Public Overrides ReadOnly Property HasChanged() As Boolean
            Get
                ' Always False, even though Name and Visible raise _Changed.
                Return False
            End Get
        End Property

        Public Overloads Overrides ReadOnly Property Highlander() As Boolean
            Get
                ' Among the elements in these classes, the only one that returns True.
                Return True
            End Get
        End Property
        Public Overloads Overrides ReadOnly Property MustBeAloneOnPage() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overloads Overrides ReadOnly Property MustBeFirstOnPage() As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overloads Overrides ReadOnly Property MustBeLastOnPage() As Boolean
            Get
                Return False
            End Get
        End Property
        Dim _Name As String = "Seiteneigenschaften\Seiteneigenschaften"
        Public Overloads Overrides Property Name() As String
            Get
                Return _Name
            End Get
            Set(ByVal Value As String)
                If Not Value = _Name Then
                    _Changed = True
                    _Name = Value
                End If
            End Set
        End Property
        Public Overloads Overrides ReadOnly Property Tag() As String
            Get
                Return "pinfo"
            End Get
        End Property
        ''' <summary>
        ''' Never initialised, so new instances start invisible.
        ''' </summary>
        Dim _Vis As Boolean
        Public Overloads Overrides Property Visible() As Boolean
            Get
                Return _Vis
            End Get
            Set(ByVal Value As Boolean)
                If Not Value = _Vis Then
                    _Vis = Value
                    _Changed = True
                End If
            End Set
        End Property
    End Class
End Namespace
