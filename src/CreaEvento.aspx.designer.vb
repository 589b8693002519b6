'''<summary>
'''Controllo WebForm6.
'''</summary>
'''<remarks>
'''Classe generata automaticamente.
'''</remarks>
Partial Public Class WebForm6

    '''<summary>
    '''Controllo btnEventi.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents btnEventi As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controllo btnUtenti.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents btnUtenti As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controllo lblErrori0.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblErrori0 As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controllo pnlCatchCmapi.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents pnlCatchCmapi As Global.System.Web.UI.WebControls.Panel

    '''<summary>
    '''Controllo txtEvento.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents txtEvento As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controllo txtTitoloEvento.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents txtTitoloEvento As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controllo txtDescrizione.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents txtDescrizione As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controllo txtLuogo.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents txtLuogo As Global.System.Web.UI.WebControls.TextBox

    '''<summary>
    '''Controllo calData.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents calData As Global.System.Web.UI.WebControls.Calendar

    '''<summary>
    '''Controllo lblErrori.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents lblErrori As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''Controllo btnCreaEvento.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents btnCreaEvento As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''Controllo btnAnnullaC.
    '''</summary>
    '''<remarks>
    '''Campo generato automaticamente.
    '''Per la modifica, spostare la dichiarazione del campo dal file di progettazione al file code-behind.
    '''</remarks>
    Protected WithEvents btnAnnullaC As Global.System.Web.UI.WebControls.Button
End Class
