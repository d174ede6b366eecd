''' <summary>
''' Carries the source and destination paths for one copy step together with its outcome flags.
''' FixProcess.CopySourceFiles reads SourcePath and DestinationPath and sets SuccessInstall, while
''' CopyFixPackFiles only sets SuccessInstall. The one-argument constructor leaves SourcePath as
''' Nothing, so that form suits only steps that never read it. Each flag stays False until something
''' writes it.
''' </summary>
Public Class Installer
    Private strDesPath As String
    Private strSouPath As String
    Private blnSuccessInstall As Boolean
    Private blnSuccessRemove As Boolean
    Private blnSuccessCopyAndRename As Boolean
    Public Sub New(ByVal Destination As String)
        strDesPath = Destination
    End Sub

    Public Sub New(ByVal Source As String, ByVal Destination As String)
        strDesPath = Destination
        strSouPath = Source
    End Sub

    '================================= PROPERTY ======================================
    Property DestinationPath() As String
        Get
            Return strDesPath
        End Get
        Set(ByVal pvalue As String)
            strDesPath = pvalue
        End Set
    End Property

    Property SourcePath() As String
        Get
            Return strSouPath
        End Get
        Set(ByVal pvalue As String)
            strSouPath = pvalue
        End Set
    End Property

    Property SuccessInstall() As Boolean
        Get
            Return blnSuccessInstall
        End Get
        Set(ByVal value As Boolean)
            blnSuccessInstall = value
        End Set
    End Property

    Property SuccessCopyAndRename() As Boolean
        Get
            Return blnSuccessCopyAndRename
        End Get
        Set(ByVal value As Boolean)
            blnSuccessCopyAndRename = value
        End Set
    End Property

End Class
