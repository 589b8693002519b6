Partial Public Class WebForm3

    '''<summary>
    '''Controllo btnEventi.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica spostare la dichiarazione di campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents btnEventi As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controllo btnEventi1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica spostare la dichiarazione di campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents btnEventi1 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controllo btnAggiornaUt.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica spostare la dichiarazione di campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents btnAggiornaUt As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controllo pnlCatchCmapi.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica spostare la dichiarazione di campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents pnlCatchCmapi As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controllo txtUtente.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica spostare la dichiarazione di campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents txtUtente As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controllo txtNome.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica spostare la dichiarazione di campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents txtNome As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controllo txtCognome.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica spostare la dichiarazione di campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents txtCognome As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controllo txtPassword.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica spostare la dichiarazione di campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents txtPassword As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controllo txtPasswordC.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica spostare la dichiarazione di campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents txtPasswordC As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controllo cbxAdmin.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica spostare la dichiarazione di campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents cbxAdmin As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Controllo lblErrori.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica spostare la dichiarazione di campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblErrori As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controllo btnSalvaUtente.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica spostare la dichiarazione di campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents btnSalvaUtente As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controllo btnAnnullaC.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica spostare la dichiarazione di campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents btnAnnullaC As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controllo pnlCatchCmapi0.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica spostare la dichiarazione di campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents pnlCatchCmapi0 As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controllo txtPadre.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica spostare la dichiarazione di campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents txtPadre As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controllo txtFiglio.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica spostare la dichiarazione di campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents txtFiglio As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controllo lblErrori0.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica spostare la dichiarazione di campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblErrori0 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controllo btnSalvaRelazione.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica spostare la dichiarazione di campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents btnSalvaRelazione As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controllo btnAnnullaC0.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica spostare la dichiarazione di campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents btnAnnullaC0 As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controllo GridView3.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica spostare la dichiarazione di campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents GridView3 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controllo SqlDataSource1.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica spostare la dichiarazione di campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents SqlDataSource1 As Global.System.Web.UI.WebControls.SqlDataSource

    '''<summary>
    '''Controllo GridView2.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica spostare la dichiarazione di campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents GridView2 As Global.System.Web.UI.WebControls.GridView

    '''<summary>
    '''Controllo SqlDataSource2.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica spostare la dichiarazione di campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents SqlDataSource2 As Global.System.Web.UI.WebControls.SqlDataSource
End Class
