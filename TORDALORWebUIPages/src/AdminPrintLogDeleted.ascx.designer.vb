Partial Public Class AdminPrintLogDeleted

    '''<summary>
    '''btnBackHome control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnBackHome As System.Web.UI.WebControls.Button

    '''<summary>
    '''btnBackOnOne control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents btnBackOnOne As System.Web.UI.WebControls.Button

    '''<summary>
    '''hlDeletePrintLogTop control.
    '''</summary>
    '''<remarks>
    '''Auto-generated field.
    '''To modify move field declaration from designer file to code-behind file.
    '''</remarks>
    Protected WithEvents hlDeletePrintLogTop As System.Web.UI.WebControls.HyperLink
End Class
