Option Strict On
Option Explicit On


Partial Public Class UI_PageModules_Common_ChangeUserInformation_ChangeUserInfoComp

    '''<summary>
    '''hlTop 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改：將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents hlTop As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''hlSub1 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改：將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents hlSub1 As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''hlSub2 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改：將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents hlSub2 As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''hlSub3 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改：將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents hlSub3 As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''LblSeparate 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改：將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents LblSeparate As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''btnBackHome 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改：將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents btnBackHome As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnBackOnOne 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改：將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents btnBackOnOne As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''hlChangeUserInfoTop 控制項。
    '''</summary>
    '''<remarks>
    '''自動產生的欄位。
    '''修改：將欄位宣告從 Designer 檔案移至程式碼後置檔案。
    '''</remarks>
    Protected WithEvents hlChangeUserInfoTop As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''Profile 屬性。
    '''</summary>
    '''<remarks>
    '''自動產生的屬性。
    '''</remarks>
    Protected ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile, Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance 屬性。
    '''</summary>
    '''<remarks>
    '''自動產生的屬性。
    '''</remarks>
    Protected ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance, Global.ASP.global_asax)
        End Get
    End Property
End Class
