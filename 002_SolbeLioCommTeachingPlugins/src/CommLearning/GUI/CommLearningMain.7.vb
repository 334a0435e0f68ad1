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
            Public Form As Object
            Public Page As Crownwood.Magic.Controls.TabPage
            Public Leaf As Crownwood.Magic.Controls.TabGroupLeaf
        End Structure

        ''' <summary>
        ''' Opens the page editor for a page. The page editor is not part of this build yet.
        ''' </summary>
        Friend Sub ShowEditorForUnit(ByVal Unit As Unit)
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
