' An editor element that places an animation file on a page as HTML object and embed markup.
' GetCreateForm builds a frmFlash dialog and fills it from the first BinData entry and the loop,
' width and height fields. While that dialog is held, the Settings getter reads its controls back
' into the fields before packing them into nine bytes. The Settings setter restores the fields
' from such bytes. ClosingCreateForm passes the element to the dialog and drops it, so later reads
' use only the stored fields. GetTag writes markup from the fields and the single binary entry.
Imports SolbeLio.CommTeaching.Plugins.CommLearning.Editor.Elements.GUI
Imports System.Globalization
Namespace CommLearning.Editor.Elements
    Public Class Flash
        Inherits ElementBase

        ''' <summary>
        ''' Set by GetCreateForm and cleared by ClosingCreateForm; while it is not Nothing, its
        ''' controls override the loop, width and height fields whenever Settings is read.
        ''' </summary>
        Private FlFrm As frmFlash

        Private _Name As String = "Interaktive Inhalte\Flash"
        Public _Loop As Boolean
        Public _Width As Integer = 300
        Public _Height As Integer = 300
        Private _Vis As Boolean

        Public Overrides Sub ClosingCreateForm()
            ' The dialog is given this element before the reference is dropped, since afterwards
            ' the form's values can no longer reach Settings.
            If Not FlFrm Is Nothing Then
                FlFrm.ClosingForm(Me)
            End If
            FlFrm = Nothing
        End Sub

        Public Overrides Function CreateInstance() As ElementBase
            Dim tmp As ElementBase = New Flash
            Return tmp
        End Function

        Public Overrides ReadOnly Property Description() As String
            Get
                Return "Fügt eine Flash-Animation ein."
            End Get
        End Property

        Public Overrides Function GetCreateForm() As SolbeLio.CommTeaching.Docking.DockChild
            FlFrm = New frmFlash
            ' The dialog shows the string form of the first binary entry as the path; with no
            ' entries the box is cleared.
            If BinData.Count > 0 Then
                FlFrm.txtPath.Text = BinData.GetByIndex(0).ToString
            Else
                FlFrm.txtPath.Text = ""
            End If
            FlFrm.txtWidth.Value = _Width
            FlFrm.txtHeight.Value = _Height
            FlFrm.cbLoop.Checked = _Loop
            Return FlFrm
        End Function

        Public Overrides Function GetTag(ByVal IsPreview As Boolean, ByVal IsWBT As Boolean) As String
            ' Markup is produced only for exactly one entry; zero or several entries give an empty
            ' string, so nothing is rendered.
            If BinData.Count = 1 Then
                Dim loop1 As String
                ' Lower-case literals are used because Boolean.ToString would give "True" or
                ' "False".
                If _Loop Then loop1 = "true" Else loop1 = "false"

                ' Sizes use invariant formatting so they stay plain digits under any culture.
                ' Path, sizes and loop appear both as object parameters and as embed attributes,
                ' so either tag carries the same values.
                Return "<object classid=""clsid:D27CDB6E-AE6D-11cf-96B8-444553540000"" codebase=""http://download.macromedia.com/pub/shockwave/cabs/flash/swflash.cab#version=5,0,0,0"" width=""" + _Width.ToString(NumberFormatInfo.InvariantInfo) + """ height=""" + _Height.ToString(NumberFormatInfo.InvariantInfo) + """>" + _
                                            "<param name=""movie"" value=""" + BinData.GetByIndex(0).ToString + """>" + _
                                            "<param name=""quality"" value=""high"">" + _
                                            "<param name=""LOOP"" value=""" + loop1 + """>" + _
                                            "<param name=""PLAY"" value=""true"">" + _
                                            "<embed src=""" + BinData.GetByIndex(0).ToString + """ quality=""high"" pluginspage=""http://www.macromedia.com/shockwave/download/index.cgi?P1_Prod_Version=ShockwaveFlash"" type=""application/x-shockwave-flash"" width=""" + _Width.ToString(NumberFormatInfo.InvariantInfo) + """ height=""" + _Height.ToString(NumberFormatInfo.InvariantInfo) + """ loop=""" + loop1 + """ play=""true"">" + _
                                            "</embed>" + _
                                          "</object>"
            Else
                Return ""
            End If
        End Function

        Public Overrides ReadOnly Property HasChanged() As Boolean
            Get
                Return True
            End Get
        End Property

        Public Overrides ReadOnly Property Highlander() As Boolean
            Get
                Return False
            End Get
        End Property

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
            Set(ByVal Value As String)
                _Name = Value
            End Set
        End Property

        ''' <summary>
        ''' Layout: byte 0 is the loop flag, bytes 1 to 4 the width, bytes 5 to 8 the height, in
        ''' BitConverter's machine byte order. For example, loop on with 300 by 300 on a
        ''' little-endian machine gives 01 2C 01 00 00 2C 01 00 00.
        ''' </summary>
        Public Overrides Property Settings() As Byte()
            Get
                If Not FlFrm Is Nothing Then
                    _Loop = FlFrm.cbLoop.Checked
                    ' Decimal.ToInt32 drops any fractional part, truncating toward zero.
                    _Width = Decimal.ToInt32(FlFrm.txtWidth.Value)
                    _Height = Decimal.ToInt32(FlFrm.txtHeight.Value)
                End If

                ' The bound 8 is an upper index in VB, so the array holds nine bytes.
                Dim b(8) As Byte
                ' GetBytes of a Boolean yields one byte, so only one is copied.
                Array.Copy(BitConverter.GetBytes(_Loop), 0, b, 0, 1)
                Array.Copy(BitConverter.GetBytes(_Width), 0, b, 1, 4)
                Array.Copy(BitConverter.GetBytes(_Height), 0, b, 5, 4)
                Return b
            End Get
            Set(ByVal Value As Byte())
                If Not Value Is Nothing Then
                    ' Nothing or any length other than nine is ignored, leaving the current fields
                    ' unchanged.
                    If Value.Length = 9 Then
                        _Loop = BitConverter.ToBoolean(Value, 0)
                        _Width = BitConverter.ToInt32(Value, 1)
                        _Height = BitConverter.ToInt32(Value, 5)
                    End If
                End If
            End Set
        End Property

        Public Overrides ReadOnly Property Tag() As String
            Get
                Return "flash"
            End Get
        End Property

        Public Overrides Property Visible() As Boolean
            Get
                Return _Vis
            End Get
            Set(ByVal Value As Boolean)
                _Vis = Value
            End Set
        End Property

    End Class
End Namespace
