''' <summary>
''' What a link file (*.MRLnk) holds, stored with XmlSerializer: the two models it connects, the
''' link version it was made with, whether it covers selected elements only, and the revision
''' numbers each side has exported and imported.
''' </summary>
Public Class LinkSettings

    ''' <summary>
    ''' The link manager's current version, "15.02.01" with the dots removed.
    ''' </summary>
    Public Const CurrentLinkVerNo As Integer = 150201

    Public LinkVerNo As Integer
    Public CurRevitFile As String = ""
    Public CurMSFile As String = ""
    Public SelectedElems As Boolean
    Public SelectedIds As Integer()
    Public RvtRevNoExported As Integer
    Public RvtRevNoImportedtoMS As Integer
    Public MSRevNoExported As Integer
    Public MSRevNoImportedtoRvt As Integer

    ''' <summary>
    ''' Starts a new link at the current version with nothing exported or imported yet.
    ''' </summary>
    Public Sub Initialise()
        LinkVerNo = CurrentLinkVerNo
        CurRevitFile = ""
        CurMSFile = ""
        SelectedElems = False
        SelectedIds = Nothing
        RvtRevNoExported = 0
        RvtRevNoImportedtoMS = 0
        MSRevNoExported = 0
        MSRevNoImportedtoRvt = 0
    End Sub

End Class
