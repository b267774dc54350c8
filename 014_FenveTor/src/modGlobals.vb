Imports FenveTor.InnoCielo.Meridian.Extensions

''' <summary>
''' Star topology of a vault, taken from ALLALIOShares.IsHub
''' </summary>
Public Enum Star
    NoStar = 0
    Hub = 1
    Spoke = 2
End Enum

''' <summary>
''' Synchronisation mode of the star (flags)
''' </summary>
<Flags()> _
Public Enum StarModeType
    Offline = 0
    DesignH = 1
End Enum

''' <summary>
''' Globals shared by the extensions
''' </summary>
Module modGlobals

    ''' <summary>
    ''' Audit writer of the open briefcase (set in AfterOpenBriefcase)
    ''' </summary>
    Public AuditAllalio As AuditTrials

    ''' <summary>
    ''' True when the current user holds the vault privilege
    ''' </summary>
    Public Function HasPrivilege(ByVal ext As IBCExtensionHost, ByVal privilege As String) As Boolean
        Return ext.ScriptObjects.User.HasPrivilege(privilege)
    End Function

End Module

''' <summary>
''' A project shared with the project portal (row of WebProjects)
''' </summary>
Public Class WebProject
    Public Class WebProjectDef
        Public ProjectName As String = ""
        Public FolderPath As String = ""
        Public Workspaceid As String = ""
        Public Folderid As String = ""
        Public Info As String = ""
        Public Active As Integer = 0
        Public ShareName As String = ""
        Public SiteUrl As String = ""
    End Class
End Class
