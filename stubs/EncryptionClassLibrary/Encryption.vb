' Stand-in for EncryptionClassLibrary (Encryption.Hash / Encryption.Data): the MD5 hash of a
' string as hex, over the framework's MD5.
Namespace EncryptionClassLibrary.Encryption

    Public Class Data
        Friend ReadOnly Bytes As Byte()

        Public Sub New(text As String)
            Bytes = System.Text.Encoding.UTF8.GetBytes(text)
        End Sub

        Friend Sub New(b As Byte())
            Bytes = b
        End Sub

        Public ReadOnly Property Hex As String
            Get
                Return String.Concat(Bytes.Select(Function(x) x.ToString("x2")))
            End Get
        End Property
    End Class

    Public Class Hash
        Public Enum Provider
            MD5
        End Enum

        ''' <summary>
        ''' The provider is ignored and MD5 is always used, whereas the library hashes with the
        ''' chosen provider.
        ''' </summary>
        Public Sub New(p As Provider)
        End Sub

        Public Function Calculate(d As Data) As Data
            Using md5 = System.Security.Cryptography.MD5.Create()
                Return New Data(md5.ComputeHash(d.Bytes))
            End Using
        End Function
    End Class

End Namespace
