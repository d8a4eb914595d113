' Stand-in for the CLAppUpdate library (UpdateChecker): requests the update URL in the background
' and reports whether an update is available. The answer the stand-in reads is a JSON object such
' as {"update_available": true}.
Imports System.Runtime.Serialization

Namespace CLAppUpdate

    Public Class UpdateChecker

        <DataContract>
        Public Class UpdateInfo
            <DataMember> Public update_available As Boolean
        End Class

        Public Class UpdateResult
            Public gotError As Boolean
            Public updateObj As UpdateInfo
        End Class

        Public Event UpdateCompleted(r As UpdateResult)

        Public Sub StartCheckUpdate(url As String)
            Threading.Tasks.Task.Run(
                Sub()
                    Dim r As New UpdateResult
                    Try
                        Using wc As New Net.WebClient, ms As New IO.MemoryStream(wc.DownloadData(url))
                            r.updateObj = CType(New Json.DataContractJsonSerializer(GetType(UpdateInfo)).ReadObject(ms), UpdateInfo)
                        End Using
                    Catch ex As Exception
                        r.gotError = True
                    End Try
                    RaiseEvent UpdateCompleted(r)
                End Sub)
        End Sub

    End Class

End Namespace
