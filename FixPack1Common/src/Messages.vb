' Japanese message and caption texts shown to the user by the installer, kept as constants;
' FixProcess pairs STR_ERROR_TITLE as the caption with its error texts in message boxes.
Imports System.Windows.Forms

Public Class Messages
    Public Const STR_NO_SOURCE_FOLDER As String = "プログラムの起動に失敗しました。" + ControlChars.NewLine + "インストール・パッケージを確認して、もう一度実行してください。"
    ''' <summary>
    ''' Ends with a "KEY: " label after a line break, so text appended to it appears as the key.
    ''' </summary>
    Public Const STR_CANNOT_FIND_KEY As String = "レジストリーのアクセスに失敗しました。" + ControlChars.NewLine + "KEY: "
    Public Const STR_ERROR_READ_CFG As String = "設定ファイルのアクセスに失敗しました。"

    Public Const STR_COPY_ERROR As String = "ファイルをコピーできません。"
    ''' <summary>
    ''' Same text as STR_ERROR_READ_CFG, so the user cannot tell these two cases apart.
    ''' </summary>
    Public Const STR_FAIL_TO_UPDATE As String = "設定ファイルのアクセスに失敗しました。"
    Public Const STR_ERROR_STOP_IIS As String = "IIS でエラーが発生しました。"
    ''' <summary>
    ''' Identical to STR_ERROR_STOP_IIS; only the code path tells a failed start from a failed stop.
    ''' </summary>
    Public Const STR_ERROR_START_IIS As String = "IIS でエラーが発生しました。"

    Public Const STR_NO_PERMISSION As String = "この操作を実行する権限がありません。"
    Public Const STR_IIS_DOES_NOT_INSTALL As String = "インターネット インフォメーション サービス (IIS) がインストールされていません。"
    Public Const STR_DB2_DOES_NOT_SETUP As String = "IBM DB2 Universal Database がインストールされていません。"


    Public Const STR_ERROR_TITLE As String = "ISec サーバー セットアップ・ウィザード"
    Public Const STR_FOLDER_NAME_TOO_LONG As String = "インストール先のフォルダー名は 220 文字 (1 バイト文字の場合) 以内にしてください。"
    Public Const STR_SERVICE_STARTUP_TYPE As String = "ASP.NET 状態サービス (State Service) が無効になっています。" & vbCrLf & _
    "ISec サーバーを動作させるためには、ASP.NET 状態サービス (State Service) を有効にする必要があります。" & vbCrLf & _
    "ASP.NET 状態サービス (State Service) の「スタートアップの種類」を「自動」に変更してよろしいですか？"

    Public Const STR_NOT_TO_CHANGE As String = "ASP.NET 状態サービス (State Service) の「スタートアップの種類」を「手動」または「自動」に変えてから、再度インストールを実行してください。"
    ''' <summary>
    ''' Same text as STR_ERROR_TITLE.
    ''' </summary>
    Public Const STR_MESSAGE_BOX_TITLE As String = "ISec サーバー セットアップ・ウィザード"
End Class
