Imports FenveTor.InnoCielo.Meridian.Extensions
Imports FenveTor.InnoCielo.Meridian.Scripting

''' <summary>
''' Keeps a vault table that records when a document was last transferred, per document, work
''' package and target share. Each row also holds the document's modified time, file name,
''' in-transit flag and stamp. ALLALIOSetLastTransferDate looks up the key for the script context's
''' document and then updates the matching row or inserts a new one. CleanTableLastTransferDate
''' drops all of a document's rows, and IsInLastTransferDate only asks whether a document has any
''' row for a share. Only the setter turns table errors into table-specific exceptions; the other
''' two let them reach the caller.
''' </summary>
Friend Module tableLastTransferDate

    ''' <summary>
    ''' Each row is keyed by document ID, work package ID and target share together.
    ''' </summary>
    Private Class ALLALIOLastTransferDate
        ''' <summary>
        ''' Table name passed to the vault by every method here; no code here creates the table, so
        ''' it must already exist in the vault.
        ''' </summary>
        Public Const TABLE = "ALLALIOLastTransferDate"
        '--
        Public Const coDoclID = "DocumentID"
        Public Const colWorkPackageID = "WorkPackageID"
        Public Const colTargetShare = "TargetShare"
        ''' <summary>
        ''' ModifiedDate and TransferDate are written as OLE Automation doubles, not Date values, so
        ''' comparisons against them need Date.FromOADate or ToOADate.
        ''' </summary>
        Public Const colModifiedDate = "ModifiedDate"
        Public Const colTransferDate = "TransferDate"
        Public Const colDocName = "DocName"
        Public Const colInTransit = "InTransit"
        ''' <summary>
        ''' Stamp value given by the caller of the setter as a Long; it is written on both insert
        ''' and update.
        ''' </summary>
        Public Const colStamp = "TransitStamp"
    End Class
    '-----------------------------------------------------------------------------------------------------------------------------------
    Private AllColumns As String() = _
        New String() {ALLALIOLastTransferDate.coDoclID, _
                      ALLALIOLastTransferDate.colWorkPackageID, _
                      ALLALIOLastTransferDate.colTargetShare, _
                      ALLALIOLastTransferDate.colModifiedDate, _
                      ALLALIOLastTransferDate.colTransferDate, _
                      ALLALIOLastTransferDate.colDocName, _
                      ALLALIOLastTransferDate.colInTransit, _
                      ALLALIOLastTransferDate.colStamp}

    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Sub ALLALIOSetLastTransferDate(ByVal ext As IBCExtensionHost, ByVal ShareName As String, ByVal WorkPackageID As String, ByVal InTransitValue As Boolean, Optional ByVal CleanTransferValue As Boolean = False, Optional Stamp As Long = 0)
        ' Works on the document in the current script context. Its ID, modification time and file
        ' name are what get stored.
        Dim doc As BCSDocument = ext.ScriptObjects.Document : Dim thisVault As BCSVault = ext.ScriptObjects.Vault
        ' The lookup and the write both sit inside this Try, so an ArgumentException or
        ' UnauthorizedAccessException from either step is replaced by a table-specific exception,
        ' and the original exception is not passed on.
        Try
            ' Filters on all three key columns and returns only the document ID column, because
            ' only the number of matching rows is used to choose between update and insert.
            Dim vr As Object(,) = DirectCast(thisVault.Table(ALLALIOLastTransferDate.TABLE).GetValues(New String() {"[" & ALLALIOLastTransferDate.coDoclID & "]", _
                                                                                                                              "[" & ALLALIOLastTransferDate.colWorkPackageID & "]", _
                                                                                                                              "[" & ALLALIOLastTransferDate.colTargetShare & "]"}, _
                                                                                                                                      New Object() {doc.ID, WorkPackageID, ShareName}, "[" & ALLALIOLastTransferDate.coDoclID & "]"), Object(,))
            ' Dates are stored as OLE Automation doubles. Date.MinValue converts to 0.0, so a
            ' cleaned row holds zero instead of the server time.
            Dim tDate As Double
            ' The flag decides only the TransferDate value; ModifiedDate, file name, in-transit
            ' flag and stamp are written the same way in both cases.
            If CleanTransferValue = True Then
                tDate = Date.MinValue.ToOADate
            Else
                ' Takes the time from the repository server rather than the local clock, so the
                ' stored transfer time follows the server.
                tDate = ext.Repository.ServerTime.ToOADate
            End If
            ' An existing row for the key is updated in place; otherwise one is inserted. As long
            ' as writes go through this method, each key has at most one row.
            If vr.Length > 0 Then
                ' Key columns stay as they are and the five other columns are overwritten, so
                ' ModifiedDate takes the document's modification time as of this call and any
                ' earlier stamp or in-transit value is replaced.
                thisVault.Table(ALLALIOLastTransferDate.TABLE).UpdateValues(New String() {"[" & ALLALIOLastTransferDate.coDoclID & "]", _
                                                                                    "[" & ALLALIOLastTransferDate.colWorkPackageID & "]", _
                                                                                    "[" & ALLALIOLastTransferDate.colTargetShare & "]"}, _
                                                                          New Object() {doc.ID, WorkPackageID, ShareName}, _
                                                                                        New String() {"[" & ALLALIOLastTransferDate.colModifiedDate & "]", _
                                                                                                      "[" & ALLALIOLastTransferDate.colTransferDate & "]", _
                                                                                                      "[" & ALLALIOLastTransferDate.colDocName & "]", _
                                                                                                      "[" & ALLALIOLastTransferDate.colInTransit & "]", _
                                                                                                      "[" & ALLALIOLastTransferDate.colStamp & "]"}, _
                                                                                                                                        New Object() {doc.Modified.ToOADate, tDate, doc.FileName, InTransitValue, Stamp})
            Else
                ' Stamp defaults to 0 when the caller passes none.
                thisVault.Table(ALLALIOLastTransferDate.TABLE).AddValues(New String() {"[" & ALLALIOLastTransferDate.coDoclID & "]", _
                                                                                 "[" & ALLALIOLastTransferDate.colWorkPackageID & "]", _
                                                                                 "[" & ALLALIOLastTransferDate.colTargetShare & "]", _
                                                                                 "[" & ALLALIOLastTransferDate.colModifiedDate & "]", _
                                                                                 "[" & ALLALIOLastTransferDate.colTransferDate & "]", _
                                                                                 "[" & ALLALIOLastTransferDate.colDocName & "]", _
                                                                                 "[" & ALLALIOLastTransferDate.colInTransit & "]", _
                                                                                 "[" & ALLALIOLastTransferDate.colStamp & "]"}, _
                                                                       New Object() {doc.ID, WorkPackageID, ShareName, doc.Modified.ToOADate, tDate, doc.FileName, InTransitValue, Stamp})
            End If
        Catch ex As ArgumentException
            ' An ArgumentException from the table calls is reported as the table not being
            ' defined.
            Throw New ALLALIOTableNotDefinedException(ALLALIOLastTransferDate.TABLE)
        Catch ex As UnauthorizedAccessException
            ' Lack of rights on the table is reported as access to it being denied.
            Throw New ALLALIOTableAccessDeniedException(ALLALIOLastTransferDate.TABLE)
        End Try

    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Sub CleanTableLastTransferDate(ByVal ext As IBCExtensionHost, ByVal ID As String)
        ' Deletes every row for the document, across all work packages and shares. Table errors
        ' are not translated here.
        ext.ScriptObjects.Vault.Table(ALLALIOLastTransferDate.TABLE).DeleteValues(ALLALIOLastTransferDate.coDoclID, New Object() {ID})
    End Sub

    '-----------------------------------------------------------------------------------------------------------------------------------
    Public Function IsInLastTransferDate(ext As IBCExtensionHost, ByVal ShareName As String, DocID As String) As Boolean
        ' The work package is ignored: any row for this document and share counts. Table errors
        ' are not translated here.
        Dim vr As System.Array = ext.ScriptObjects.Vault.Table(ALLALIOLastTransferDate.TABLE).GetValues(New String() {ALLALIOLastTransferDate.coDoclID, _
                                                                                                                                        ALLALIOLastTransferDate.colTargetShare}, _
                                                                                                                          New Object() {DocID, ShareName}, _
                                                                                                                          New String() {ALLALIOLastTransferDate.colTargetShare, _
                                                                                                                        ALLALIOLastTransferDate.colTransferDate})
        ' IsArray is False when the query returns Nothing, so that case also gives False.
        If IsArray(vr) AndAlso vr.Length > 0 Then
            ' For example, a row for share S written under any work package makes a call for that
            ' document and share S return True, even when that row was cleaned to a transfer date
            ' of 0.0.
            Return True
        Else
            ' Reached when no row matches the document and share, which includes a document that
            ' only has rows for other shares.
            Return False
        End If
    End Function

End Module
