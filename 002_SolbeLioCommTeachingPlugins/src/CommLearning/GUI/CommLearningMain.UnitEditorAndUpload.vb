Imports System.IO
Imports System.Net
Imports System.Text

Namespace CommLearning.GUI
    Partial Public NotInheritable Class CommLearningMain

        ''' <summary>
        ''' An open page editor: its unit, its window, and the tab and tab group that show it.
        ''' UnitsInEditor holds these keyed by the unit's DataBaseDirectory.
        ''' </summary>
        Friend Structure UnitEditorStruct
            Public Unit As Unit
            Public Form As Editor.UnitEditor
            Public Page As Crownwood.Magic.Controls.TabPage
            Public Leaf As Crownwood.Magic.Controls.TabGroupLeaf
        End Structure

        ''' <summary>
        ''' Opens the page editor for a page as a tab of TabbedGroups1, or shows its open one.
        ''' </summary>
        Friend Sub ShowEditorForUnit(ByVal Unit As Unit)
            Dim W As UnitEditorStruct
            If UnitsInEditor.Contains(Unit.DataBaseDirectory) Then
                W = CType(UnitsInEditor(Unit.DataBaseDirectory), UnitEditorStruct)
            Else
                W.Unit = Unit
                W.Form = New Editor.UnitEditor(Unit, ed, Me)
                W.Page = New Crownwood.Magic.Controls.TabPage("Editor: " & Unit.Name, W.Form.MainForm)
                W.Leaf = TabbedGroups1.ActiveLeaf
                W.Leaf.TabPages.Add(W.Page)
                UnitsInEditor.Add(Unit.DataBaseDirectory, W)
            End If
            W.Page.Selected = True
        End Sub

        ''' <summary>
        ''' An editor's tab closes only if its editor lets it (OnHiding).
        ''' </summary>
        Private Sub TabbedGroups1_PageCloseRequest(ByVal tg As Crownwood.Magic.Controls.TabbedGroups, ByVal e As Crownwood.Magic.Controls.TGCloseRequestEventArgs) Handles TabbedGroups1.PageCloseRequest
            For Each W As UnitEditorStruct In UnitsInEditor.Values
                If W.Page Is e.TabPage Then
                    e.Cancel = W.Form.OnHiding
                    If Not e.Cancel Then UnitsInEditor.Remove(W.Unit.DataBaseDirectory)
                    Exit For
                End If
            Next
        End Sub

        ''' <summary>
        ''' Posts the packed pages with the server administrator's user and password as a
        ''' multipart form (fields "User", "Password" and the file "Units") to Url. Returns the
        ''' server's answer ("OK", "FalsePass", "Error"...), "Unreachable" if no connection can be
        ''' made, "ErrorSending" if the data cannot be written and "ErrorReceiving" if no answer
        ''' can be read.
        ''' </summary>
        Friend Function SendUnitToCLServer(ByVal Data As Byte(), ByVal Url As String, ByVal User As String, ByVal Password As String) As String
            Const Boundary As String = "---------------------------41184676334"
            Dim Body As New MemoryStream
            Dim Head As String = "--" & Boundary & vbCrLf & "Content-Disposition: form-data; name=""User""" & vbCrLf & vbCrLf & User & vbCrLf & _
                "--" & Boundary & vbCrLf & "Content-Disposition: form-data; name=""Password""" & vbCrLf & vbCrLf & Password & vbCrLf & _
                "--" & Boundary & vbCrLf & "Content-Disposition: form-data; name=""Units""; filename=""units.elu""" & vbCrLf & "Content-Type: application/octet-stream" & vbCrLf & vbCrLf
            Dim HeadBytes As Byte() = Encoding.UTF8.GetBytes(Head)
            Dim TailBytes As Byte() = Encoding.UTF8.GetBytes(vbCrLf & "--" & Boundary & "--" & vbCrLf)
            Body.Write(HeadBytes, 0, HeadBytes.Length)
            Body.Write(Data, 0, Data.Length)
            Body.Write(TailBytes, 0, TailBytes.Length)

            Dim Req As HttpWebRequest
            Dim ReqStream As Stream
            Try
                Req = CType(WebRequest.Create(Url), HttpWebRequest)
                Req.Method = "POST"
                Req.ContentType = "multipart/form-data; boundary=" & Boundary
                Req.ContentLength = Body.Length
                ReqStream = Req.GetRequestStream()
            Catch
                Return "Unreachable"
            End Try
            Try
                Body.WriteTo(ReqStream)
                ReqStream.Close()
            Catch
                Return "ErrorSending"
            End Try
            Try
                Using Reader As New StreamReader(Req.GetResponse().GetResponseStream(), Encoding.UTF8)
                    Return Reader.ReadToEnd().Trim()
                End Using
            Catch
                Return "ErrorReceiving"
            End Try
        End Function

    End Class
End Namespace
