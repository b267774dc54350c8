' Stores and reads web project records in the WebProjects vault table. Each record holds a
' project, its path, a workspace ID, a start folder ID, info text and an active flag. Every method
' writes and reads columns in AllColumns order, so array positions line up with columns. Each
' method turns an ArgumentException into a table-not-defined exception and an
' UnauthorizedAccessException into an access-denied exception, both naming the table.
Imports FenveTor.InnoCielo.Meridian.Extensions
Imports FenveTor.InnoCielo.Meridian.Scripting

Module tableProjectWBS

#Region "Tables"

    ' description:    Constants relating to the project wbs table          
    Private Class ProjectWBS

        Public Const TABLE As String = "WebProjects"

        Public Const colPRJNUM As String = "Project"
        Public Const colFOLDER As String = "ProjectPath"
        Public Const colWSID As String = "WorkspaceID"
        Public Const colWSINFO As String = "Info"
        Public Const colSTARTFOLDER As String = "FolderID"
        Public Const colACTIVE As String = "Active"


    End Class

#End Region

    ''' <summary>
    ''' Column order is the contract for both AddValues and the query results: index 0 is the
    ''' project, 1 the path, 2 the workspace ID, 3 the start folder ID, 4 the info and 5 the active
    ''' flag.
    ''' </summary>
    Private AllColumns() As String = _
        {ProjectWBS.colPRJNUM, ProjectWBS.colFOLDER, _
         ProjectWBS.colWSID, ProjectWBS.colSTARTFOLDER, _
         ProjectWBS.colWSINFO, ProjectWBS.colACTIVE}

    Public Sub AddProject(ByVal ext As IBCExtensionHost, ByVal proj As String, _
                          ByVal folder As String, ByVal wsid As String, _
                          ByVal startfolderid As String, ByVal wsinfo As String)
        Try
            'repplace folder if already exists
            DeleteProject(ext, proj)

            ' Values follow AllColumns order, and new records are stored with Active set to 1.
            Dim Values() As Object = _
                {proj, folder, wsid, startfolderid, wsinfo, 1}

            ext.ScriptObjects.Vault.Table(ProjectWBS.TABLE) _
                .AddValues(AllColumns, Values)

        Catch exArg As ArgumentException
            ' Both handlers replace the original exception with a new one built only from the
            ' table name, so its message and stack trace are not carried over.
            Throw New ALLALIOTableNotDefinedException(ProjectWBS.TABLE)
        Catch exAcc As UnauthorizedAccessException
            Throw New ALLALIOTableAccessDeniedException(ProjectWBS.TABLE)
        End Try
    End Sub

    ''' <summary>
    ''' Looks up a project by its name in the Project column.
    ''' </summary>
    Public Function GetProject(ByVal ext As IBCExtensionHost, _
                               ByVal proj As String) As WebProject.WebProjectDef
        Try
            Dim constraintColumns() As String = {ProjectWBS.colPRJNUM}
            Dim constraintValues() As Object = {proj}

            ' The query returns a two-dimensional array indexed by column first and row second, so
            ' Result(2, 0) is the workspace ID of the first matching row.
            Dim Result(,) As Object = CType(ext.ScriptObjects.Vault _
                .Query(ProjectWBS.TABLE).GetValues(constraintColumns, constraintValues, AllColumns),
                    Object(,))

            Dim projInfo As New WebProject.WebProjectDef

            ' Only the first matching row is used. When nothing matches, the WebProjectDef is
            ' returned with no field set, so callers get an object rather than Nothing.
            If Result.Length > 0 Then
                projInfo.ProjectName = Result(0, 0).ToString
                projInfo.FolderPath = Result(1, 0).ToString
                projInfo.Workspaceid = Result(2, 0).ToString
                projInfo.Folderid = Result(3, 0).ToString
                projInfo.Info = Result(4, 0).ToString
                projInfo.Active = Convert.ToInt32(Result(5, 0))
            End If

            Return projInfo
        Catch exArg As ArgumentException
            Throw New ALLALIOTableNotDefinedException(ProjectWBS.TABLE)
        Catch exAcc As UnauthorizedAccessException
            Throw New ALLALIOTableAccessDeniedException(ProjectWBS.TABLE)
        End Try
    End Function

    ''' <summary>
    ''' Looks up a project by workspace ID and start folder ID, which must both match, and fills the
    ''' result the same way as the name-based overload.
    ''' </summary>
    Public Function GetProject(ByVal ext As IBCExtensionHost, _
                               ByVal wsid As String, _
                               ByVal startfolderid As String) As WebProject.WebProjectDef
        Try
            Dim constraintColumns() As String = {ProjectWBS.colWSID, ProjectWBS.colSTARTFOLDER}
            Dim constraintValues() As Object = {wsid, startfolderid}

            Dim Result(,) As Object = CType(ext.ScriptObjects.Vault _
                .Query(ProjectWBS.TABLE).GetValues(constraintColumns, constraintValues, AllColumns), Object(,))

            Dim projInfo As New WebProject.WebProjectDef

            If Result.Length > 0 Then
                projInfo.ProjectName = Result(0, 0).ToString
                projInfo.FolderPath = Result(1, 0).ToString
                projInfo.Workspaceid = Result(2, 0).ToString
                projInfo.Folderid = Result(3, 0).ToString
                projInfo.Info = Result(4, 0).ToString
                projInfo.Active = Convert.ToInt32(Result(5, 0))
            End If

            Return projInfo
        Catch exArg As ArgumentException
            Throw New ALLALIOTableNotDefinedException(ProjectWBS.TABLE)
        Catch exAcc As UnauthorizedAccessException
            Throw New ALLALIOTableAccessDeniedException(ProjectWBS.TABLE)
        End Try
    End Function

    Public Function GetAllProjects(ByVal ext As IBCExtensionHost) _
        As List(Of WebProject.WebProjectDef)

        Try
            ' Empty constraint arrays select every row of the table.
            Dim constraintColumns() As String = {}
            Dim constraintValues() As Object = {}

            Dim Result(,) As Object = CType(ext.ScriptObjects.Vault _
                .Query(ProjectWBS.TABLE).GetValues(constraintColumns, constraintValues, AllColumns), Object(,))

            Dim allInfo As New List(Of WebProject.WebProjectDef)

            If Result.Length > 0 Then
                ' UBound on dimension 2 is the last row index, so a result with three rows runs r
                ' from 0 to 2 and adds one WebProjectDef for each.
                For r As Long = 0 To UBound(Result, 2)
                    Dim projInfo As New WebProject.WebProjectDef
                    projInfo.ProjectName = Result(0, r).ToString
                    projInfo.FolderPath = Result(1, r).ToString
                    projInfo.Workspaceid = Result(2, r).ToString
                    projInfo.Folderid = Result(3, r).ToString
                    projInfo.Info = Result(4, r).ToString
                    projInfo.Active = Convert.ToInt32(Result(5, r))

                    allInfo.Add(projInfo)
                Next
            End If

            ' An empty table yields an empty list, not Nothing.
            Return allInfo
        Catch exArg As ArgumentException
            Throw New ALLALIOTableNotDefinedException(ProjectWBS.TABLE)
        Catch exAcc As UnauthorizedAccessException
            Throw New ALLALIOTableAccessDeniedException(ProjectWBS.TABLE)
        End Try
    End Function

    Public Sub DeleteProject(ByVal ext As IBCExtensionHost, ByVal proj As String)
        Try
            'Removed implementation - Related to Script dependency
            Throw New NotImplementedException("DeleteProject.")

        Catch exArg As ArgumentException
            Throw New ALLALIOTableNotDefinedException(ProjectWBS.TABLE)
        Catch exAcc As UnauthorizedAccessException
            Throw New ALLALIOTableAccessDeniedException(ProjectWBS.TABLE)
        End Try
    End Sub

End Module
