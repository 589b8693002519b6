Imports Microsoft.VisualBasic

Public Class VG

    ''' <summary>
    ''' Shared ReadOnly, so every page reads the same connection string, the Rievocazioni one of Web.config.
    ''' </summary>
    Public Shared ReadOnly StringaConnessione As String = System.Configuration.ConfigurationManager.ConnectionStrings("Rievocazioni").ConnectionString

    ''' <summary>
    ''' A password as tblUtenti stores it: a salt and the password's PBKDF2 (SHA-256) hash with it, in base 64,
    ''' "salt:hash". A new salt is drawn unless one is given.
    ''' </summary>
    Public Shared Function HashPassword(ByVal password As String, Optional ByVal sale As Byte() = Nothing) As String
        If sale Is Nothing Then
            sale = New Byte(15) {}
            System.Security.Cryptography.RandomNumberGenerator.Create().GetBytes(sale)
        End If
        Using pbkdf2 As New System.Security.Cryptography.Rfc2898DeriveBytes(password, sale, 10000, System.Security.Cryptography.HashAlgorithmName.SHA256)
            Return Convert.ToBase64String(sale) & ":" & Convert.ToBase64String(pbkdf2.GetBytes(32))
        End Using
    End Function

    ''' <summary>
    ''' Whether password is the one whose HashPassword is salvata.
    ''' </summary>
    Public Shared Function VerificaPassword(ByVal password As String, ByVal salvata As String) As Boolean
        Return HashPassword(password, Convert.FromBase64String(salvata.Split(":"c)(0))) = salvata
    End Function

End Class
