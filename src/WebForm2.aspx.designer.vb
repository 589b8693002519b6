Option Strict On
Option Explicit On


Partial Public Class WebForm2

    '''<summary>
    '''btnEventi control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnEventi As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnUtenti control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnUtenti As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnCreaEvento control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnCreaEvento As Global.System.Web.UI.WebControls.Button
End Class
