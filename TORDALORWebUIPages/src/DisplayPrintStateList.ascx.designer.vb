Option Strict Off
Option Explicit On

Partial Public Class DisplayPrintStateList

    '''<summary>
    '''hlTop コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、宣言をデザイナー ファイルからコード ビハインド ファイルへ移動します。
    '''</remarks>
    Protected WithEvents hlTop As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''hlSub1 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、宣言をデザイナー ファイルからコード ビハインド ファイルへ移動します。
    '''</remarks>
    Protected WithEvents hlSub1 As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''hlSub2 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、宣言をデザイナー ファイルからコード ビハインド ファイルへ移動します。
    '''</remarks>
    Protected WithEvents hlSub2 As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''hlSub3 コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、宣言をデザイナー ファイルからコード ビハインド ファイルへ移動します。
    '''</remarks>
    Protected WithEvents hlSub3 As Global.System.Web.UI.WebControls.HyperLink

    '''<summary>
    '''btnBackHome コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、宣言をデザイナー ファイルからコード ビハインド ファイルへ移動します。
    '''</remarks>
    Protected WithEvents btnBackHome As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''btnBackOnOne コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、宣言をデザイナー ファイルからコード ビハインド ファイルへ移動します。
    '''</remarks>
    Protected WithEvents btnBackOnOne As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''lblDPS コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、宣言をデザイナー ファイルからコード ビハインド ファイルへ移動します。
    '''</remarks>
    Protected WithEvents lblDPS As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblMsg コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、宣言をデザイナー ファイルからコード ビハインド ファイルへ移動します。
    '''</remarks>
    Protected WithEvents lblMsg As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''lblNumRecords コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、宣言をデザイナー ファイルからコード ビハインド ファイルへ移動します。
    '''</remarks>
    Protected WithEvents lblNumRecords As Global.System.Web.UI.WebControls.Label

    '''<summary>
    '''dgPrintLogList コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、宣言をデザイナー ファイルからコード ビハインド ファイルへ移動します。
    '''</remarks>
    Protected WithEvents dgPrintLogList As Global.System.Web.UI.WebControls.DataGrid

    '''<summary>
    '''btnDownloadCSV コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、宣言をデザイナー ファイルからコード ビハインド ファイルへ移動します。
    '''</remarks>
    Protected WithEvents btnDownloadCSV As Global.System.Web.UI.WebControls.Button

    '''<summary>
    '''cbHeadings コントロール。
    '''</summary>
    '''<remarks>
    '''自動生成されたフィールド。
    '''変更するには、宣言をデザイナー ファイルからコード ビハインド ファイルへ移動します。
    '''</remarks>
    Protected WithEvents cbHeadings As Global.System.Web.UI.WebControls.CheckBox

    '''<summary>
    '''Profile プロパティ。
    '''</summary>
    '''<remarks>
    '''自動生成されたプロパティ。
    '''</remarks>
    Protected Shadows ReadOnly Property Profile() As Global.System.Web.Profile.DefaultProfile
        Get
            Return CType(Me.Context.Profile,Global.System.Web.Profile.DefaultProfile)
        End Get
    End Property

    '''<summary>
    '''ApplicationInstance プロパティ。
    '''</summary>
    '''<remarks>
    '''自動生成されたプロパティ。
    '''</remarks>
    Protected Shadows ReadOnly Property ApplicationInstance() As Global.ASP.global_asax
        Get
            Return CType(Me.Context.ApplicationInstance,Global.ASP.global_asax)
        End Get
    End Property
End Class
