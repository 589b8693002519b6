Imports Microsoft.VisualBasic

Public Class VG

    ''' <summary>
    ''' Shared ReadOnly, so every page reads the same local SQLEXPRESS instance settings.
    ''' </summary>
    Public Shared ReadOnly StringaConnessione As String = "server=.\sqlexpress; database = Rievocazioni;  User ID=AppUser; Password=<PASSWORD>"

End Class
