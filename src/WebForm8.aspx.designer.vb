Partial Public Class WebForm8

    '''<summary>
    '''Controllo btnEventi.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents btnEventi As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controllo btnEventi0.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents btnEventi0 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controllo grdExcel.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents grdExcel As Global.System.Web.UI.WebControls.GridView
End Class
