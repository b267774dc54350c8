Imports System.Runtime.InteropServices
Imports FenveTor.InnoCielo.Meridian
Imports FenveTor.InnoCielo.Meridian.Client
Imports FenveTor.InnoCielo.Meridian.Scripting
Imports FenveTor.InnoCielo.Meridian.Server


''' <summary>
''' COM-visible, late-bound script object that reads and updates document transfer state across
''' shares: the Transfers, ALLALIOLastTransferDate and ALLALIOShares tables, document lock IDs,
''' workflow logs and the ALLALIOCollaboratingShares property. Most public functions catch
''' exceptions and return the message text, using an empty string for success. DocumentStatus,
''' AddTransfer and SetLockIDRemote do not follow this, and RequestToSend and RequestOwner return a
''' sentence on success, so callers must check each function's own convention.
''' </summary>
<Guid("6ca8704e-506e-40b9-8bce-c03a8cb6b015")> _
<ComVisible(True)> _
<ClassInterface(ClassInterfaceType.AutoDispatch)> _
<ProgId("FenveTor.AllalioSupport")> Public Class AllalioSupport
    Inherits BCScriptCallableObject

    ''' <summary>
    ''' Returns a 10-slot array for the document with this global ID, seen from RemoteShare: 0 ID, 1
    ''' version number, 2 status text, 3 e-mail of the to-do person, 4 transfer-lock flag, 5 share
    ''' with an in-transit row, 6 days since that transfer, 7 raw lock ID, 8 work package path, 9
    ''' modified date. For the two handled lookup errors only slot 2 is filled; every other slot
    ''' stays Nothing.
    ''' </summary>
    Public Function DocumentStatus(ByVal GlobalID As String, ByVal RemoteShare As String) As Object
        ' Reads through a clone, so reopening it in another work package leaves the shared
        ' Repository where it was; the clone is rolled back before returning.
        Using clonedRepository As BCRepository = Repository.Clone
            ' A non-empty ID comes back only when the document sits in a work package that has a
            ' parent; empty or Nothing keeps the clone where it is.
            Dim wpID As String = GetWpIDWithDocGlobalID(GlobalID)
            If Not String.IsNullOrEmpty(wpID) Then
                clonedRepository.ReOpen(False, True, wpID)
            End If
            ' VB gives the upper bound, so this array has 10 elements, 0 to 9.
            Dim retval(9) As Object
            Dim doc As BCDocument = Nothing
            Try
                doc = clonedRepository.GetFSObject(clonedRepository.GetDocumentIDWithGlobalID(GlobalID))
            Catch ex As MeridianException
                ' Only a wrapped COMException with one of the two codes below becomes a result;
                ' any other failure is rethrown.
                If Not (ex.InnerException Is Nothing) AndAlso TypeOf ex.InnerException Is System.Runtime.InteropServices.COMException Then
                    Dim cex As System.Runtime.InteropServices.COMException = CType(ex.InnerException, System.Runtime.InteropServices.COMException)
                    If cex.ErrorCode = -2147213106 Then
                        retval(2) = "Document not found"
                        ' Slot 2 carries the message so a script can show it without catching an
                        ' exception.
                        Return retval
                    ElseIf cex.ErrorCode = -2147418113 Then
                        retval(2) = cex.Message
                        Return retval
                    End If
                End If
                ' A bare Throw keeps the original stack trace for unhandled errors.
                Throw
            End Try
            Using doc
                retval(0) = doc.ID
                retval(1) = doc.Versionable.VersionNr

                retval(2) = doc.Workflow.StatusText
                ' A lock ID starting with "$ALLALIO\" marks a document held by a transfer. In that
                ' case slot 2 keeps the bare status, and no to-do person or e-mail is added.
                Dim locker As String = doc.LockID
                ' Left returns the whole string when it is shorter than 9 characters and "" for
                ' Nothing, so an unlocked document simply fails the comparison.
                If Not Left(locker, 9).Equals("$ALLALIO\") Then
                    If (Not String.IsNullOrEmpty(doc.Workflow.TodoPerson)) Then
                        ' For example, status "Under change" becomes "Under change by " plus the
                        ' full user name of the to-do person.
                        retval(2) = doc.Workflow.StatusText & " by " & doc.Repository.GetFullUserName(doc.Workflow.TodoPerson, True)
                        '12.04.2013: getting email address of "ToDo" person (user)
                        Try
                            Using uDB As BCUserDB = Repository.AMServer.UserDB
                                ' IndexOf returns -1 for an unknown user, which leaves slot 3 as
                                ' Nothing instead of indexing a missing entry.
                                If uDB.Users.IndexOf(doc.Workflow.TodoPerson) <> -1 Then
                                    retval(3) = uDB.Users(doc.Workflow.TodoPerson).Email
                                End If
                            End Using
                        Catch ex As NotSupportedException
                            ' Only a NotSupportedException is handled here. Its full text is kept
                            ' behind an "ERR=" prefix so the fallback below can detect it.
                            If ex.Message.Length > 0 Then
                                retval(3) = "ERR=" & ex.ToString
                            End If
                        End Try

                        ' Fallback when the user database failed: the work-list address of the
                        ' same person is put in front and the error text is kept after " /",
                        ' giving "<worklist address> /ERR=System.NotSupportedException: ...".
                        If Not String.IsNullOrEmpty(retval(3)) AndAlso retval(3).ToString.StartsWith("ERR=") Then
                            retval(3) = doc.Repository.WorkLists(doc.Workflow.TodoPerson).EmailAddress + " /" + retval(3)
                        End If
                    End If
                End If

                ' Both stay at their defaults ("" and Date.MinValue) when no in-transit row exists
                ' for this document and share.
                Dim targetCollab2 As String = ""
                Dim _2dDate As Date = Nothing
                Using tp As New BCServiceProvider(Repository)
                    Using m As New BCSMetadata(tp)
                        Using tblTransferDate As BCSTable = m.Vault.Table("ALLALIOLastTransferDate")
                            ' Filters on the document, the given share and InTransit = True, and
                            ' selects WorkPackageID and TransferDate. Results are indexed (column,
                            ' row), so TransferDate is column 1.
                            Dim dv_td2(,) As Object = tblTransferDate.GetValues( _
                                   New String() {"[DocumentID]", "[TargetShare]", "[InTransit]"}, _
                                   New Object() {doc.ID, RemoteShare, True}, _
                                   New String() {"[WorkPackageID]", "[TransferDate]"}, _
                                   True, _
                                   New String() {"[TransferDate]"})
                            ' Only the first returned row is read.
                            If dv_td2.Length > 0 AndAlso dv_td2.Rank = 2 Then
                                _2dDate = dv_td2(1, 0)
                                targetCollab2 = RemoteShare
                            End If
                        End Using
                    End Using
                End Using

                ' The same 9-character prefix test as above, giving slot 4 a Boolean.
                retval(4) = IIf(Left(locker, 9) = "$ALLALIO\", True, False)
                retval(5) = targetCollab2
                '19.11.2014
                If _2dDate > Date.FromOADate(0) Then
                    ' OA dates count days, so the difference is fractional days. For example,
                    ' server 45000.5 minus transfer 44998.25 gives 2.25.
                    retval(6) = clonedRepository.ServerTime.ToOADate - _2dDate.ToOADate 'DAYS since last transfer
                Else
                    retval(6) = 0.0
                End If

                retval(7) = locker    'locker/IN Transit
                ' Slot 8 stays Nothing when the document is not in a work package.
                If Not doc.Versionable.CurrentWorkPackage Is Nothing Then retval(8) = doc.Versionable.CurrentWorkPackage.Path
                retval(9) = doc.Modified
            End Using
            ' Nothing here is meant to persist, including the ReOpen, so the clone's transaction
            ' is discarded.
            clonedRepository.Rollback()
            Return retval
        End Using
    End Function

    ''' <summary>
    ''' Reset Collaborating shares - Tells that there is no "in transit" documents anymore
    ''' </summary>
    ''' <param name="GlobalIDs"></param>
    ''' <param name="RemoteShare">Remote share name (Expect stamp)</param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ClearInTransit(ByVal GlobalIDs As Object, ByVal RemoteShare As String) As String
        ' Any failure returns the exception message; "" means every row was handled.
        Try
            Dim globalid_array() As Object

            ' A single ID is wrapped in a one-element array, so the loops below handle both forms
            ' the same way.
            If Not IsArray(GlobalIDs) Then
                globalid_array = New String() {GlobalIDs}
            Else
                globalid_array = GlobalIDs
            End If

            Using tp_insert As New BCServiceProvider(Repository)
                Using m As New BCSMetadata(tp_insert)
                    Using tblTransferDate As BCSTable = m.GetTable("ALLALIOLastTransferDate")

                        ' The stamp is the text after the first ';'. "SiteB;17" gives stamp "17",
                        ' and a share without ';' gives "".
                        Dim _stamp As String = CheckStamp(RemoteShare)
                        ' Without a stamp, InTransit is cleared for the rows of each document and
                        ' share, whatever stamp they carry.
                        If String.IsNullOrEmpty(_stamp) Then
                            Dim _cols() As String = {"[DocumentID]", "[TargetShare]"}
                            Dim _values() As Object = New Object(1) {}
                            For i As Integer = LBound(globalid_array) To UBound(globalid_array)
                                ' Global IDs that do not resolve in this vault return Nothing and
                                ' are skipped without error.
                                Dim _docid As String = Repository.GetDocumentIDWithGlobalID(globalid_array(i))
                                If Not _docid Is Nothing Then
                                    _values = New Object() {_docid, RemoteShare}
                                    tblTransferDate.UpdateValues(_cols, _values, "InTransit", False)
                                End If
                            Next
                        Else
                            'There is a stamp - means, remove only if stamp is smaller or equal than existing stamp in db
                            Dim _collab2 As String = Left(RemoteShare, RemoteShare.IndexOf(";"))
                            ' The share name used for matching is the part before the first ';',
                            ' for example "SiteB" from "SiteB;17".
                            For i As Integer = LBound(globalid_array) To UBound(globalid_array)
                                Dim _docid As String = Repository.GetDocumentIDWithGlobalID(globalid_array(i))
                                If Not _docid Is Nothing Then
                                    ' Clears only in-transit rows whose TransitStamp is at most
                                    ' the given stamp, or has none, and resets the stamp to NULL.
                                    ' If the stored stamp is 9 and the caller sends 7, the row
                                    ' stays in transit; with 7 against a stored 5, it is cleared.
                                    tblTransferDate.Update("DocumentID=? AND TargetShare=? And InTransit=? AND (TransitStamp <= ? OR TransitStamp IS NULL)", _
                                                           New Object() {_docid, _collab2, True, _stamp}, _
                                                           New String() {"InTransit", "TransitStamp"}, _
                                                           New Object() {False, DBNull.Value}) 'Set inTransit false only if stamp is not changed
                                End If
                            Next
                        End If

                    End Using
                End Using
            End Using
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Returns the second ';'-separated field or "". "A;B;C" gives "B", "A;" gives "", and an empty
    ''' or Nothing share gives "".
    ''' </summary>
    Private Function CheckStamp(ByVal share As String) As String

        Dim _result As String
        If Not String.IsNullOrEmpty(share) AndAlso share.Contains(";"c) Then
            _result = Split(share, ";"c, , CompareMethod.Text)(1)
        Else
            _result = String.Empty
        End If
        Return _result

    End Function

    'Can be used to execute any function in the OTHER Allalio/Meridian application. 
    'The remote Share where function is executed, ShareName corresponds the 
    ' site name in ALLALIOShares table in the table of the vault where this script
    ' is executed. This script looks the URL of the site from 'ALLALIOShares' and 
    ' calls the 'ALLALIOProcessor' module of the MasterscriptRootObject of the 
    ' AllalioSupport in the other vault in the other Meridian application.
    '
    ' GlobalID can be nothing or empty string. If it is given then the About Code
    ' is executed in both ends in the workpackage that corresponds to the GlobalID.
    ' GlobalID is transformed to WP-ID in remote site via AllalioSupport.callRemote()
    ' module.
    Public Function CallRemote(ByVal ShareName As String, ByVal GlobalID As String, ByVal FunctionName As String, ByVal FunctionArguments As Object) As Object
        ' Reads the connection data for ShareName from ALLALIOShares and calls FunctionName in the
        ' remote vault over HTTP. Failures come back as the message string, so a caller tells
        ' success from failure by result type, as UpdateTable does with IsArray.
        Try
            Dim rootURL As String
            Dim userName As String
            Dim userPassword As String
            Dim VaultName As String
            Using tp As New BCServiceProvider(Repository)
                Using m As New BCSMetadata(tp)
                    Using t As BCSTable = m.GetTable("ALLALIOShares")
                        Dim columns() As String = {"[ShareName]"}
                        Dim values() As Object = {ShareName}
                        Dim SelectColumns() As String = {"RootURL", "UserName", "UserPassword", "VaultName"}
                        ' The result is (column, row) in SelectColumns order, so (0,0) is RootURL
                        ' and (3,0) is VaultName of the first row.
                        Dim res(,) As Object = t.GetValues(columns, values, SelectColumns)
                        ' This exception is caught below and returned as its message.
                        If res.Length = 0 Then
                            Throw New ApplicationException(String.Format("Unknown share name: '{0}'", ShareName))
                        End If
                        rootURL = res(0, 0).ToString
                        userName = res(1, 0).ToString
                        ' The stored password goes through PlainTextPassword before it is used for
                        ' the HTTP login.
                        userPassword = PlainTextPassword(res(2, 0).ToString)
                        VaultName = res(3, 0).ToString
                    End Using
                End Using
            End Using

            Using hp As New BCHttpProvider(rootURL, userName, userPassword)
                Using xs As BCXServer = hp.Server
                    If Not String.IsNullOrEmpty(GlobalID) Then
                        Dim _a As Object = GlobalID
                        ' Asks the remote vault's ALLALIODocumentWpID to map the global ID to a
                        ' work package ID on that side.
                        Dim _wp As Object = xs.CallRemote(VaultName, "ALLALIODocumentWpID", "", _a)
                        If Not String.IsNullOrEmpty(_wp) Then
                            ' Appends the work area to the vault name, for example "VaultA"
                            ' becomes "VaultA&workarea=<id>", so the remote function runs inside
                            ' that work package.
                            VaultName = VaultName & "&workarea=" & _wp
                        End If
                    End If

                    Dim ret As Object = Nothing
                    ' Picks one of three call forms. With no global ID and no arguments, only the
                    ' function name is sent. With no arguments, the global ID is passed. Otherwise
                    ' both are passed, and an empty global ID is sent as "".
                    If String.IsNullOrEmpty(GlobalID) And FunctionArguments Is Nothing Then
                        ret = xs.CallRemote(VaultName, FunctionName)
                    ElseIf FunctionArguments Is Nothing Then
                        ret = xs.CallRemote(VaultName, FunctionName, GlobalID)
                    Else
                        ret = xs.CallRemote(VaultName, FunctionName, GlobalID, FunctionArguments)
                    End If
                    Return ret
                End Using
            End Using

        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ' Workareas are still being used in Meridian 9.5. via the Server.BCRepository.CloneRepository function
    ' this function is used mostly by the AllalioSupport functions.
    Public Function GetWpIDWithDocGlobalID(ByVal GlobalID As String) As String
        ' Returns the ID of the document's work package only when that package has a parent. A
        ' top-level package gives "", and any failure gives Nothing; DocumentStatus treats both as
        ' "stay where you are".
        Try
            Dim wpID As String = String.Empty
            Dim docID As String = Repository.GetDocumentIDWithGlobalID(GlobalID)
            Dim parent As String = Repository.GetWorkPackageIDFromDocumentID(docID)
            Using twp As BCWorkPackage = Repository.GetAnyWorkPackage(parent)
                If Not twp.ParentWorkPackage Is Nothing Then
                    wpID = twp.ID
                End If
            End Using
            Return wpID
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Script-callable entry point; the result is whatever MergeDelimitedStrings1 returns.
    ''' </summary>
    Public Function MergeDelimitedStrings(ByVal s1 As String, ByVal s2 As String) As String
        Return MergeDelimitedStrings1(s1, s2)
    End Function

    ''' <summary>
    ''' Decrypts only when the caller passes the matching key; any other key returns the password
    ''' unchanged. A Nothing key throws, because Equals is called on it.
    ''' </summary>
    Public Function GetPlainTextPassword(ByVal password As String, ByVal key As String) As String
        If key.Equals("<ALLALIO_PROCESSOR_KEY>") Then ' SAFE KEY
            Return PlainTextPassword(password)
        Else
            Return password
        End If
    End Function

    ''' <summary>
    ''' Changes the lock through the caller's Repository without committing, unlike SetLockIDRemote,
    ''' which commits its own transaction.
    ''' </summary>
    Public Function SetLockID(ByVal DocumentID As String, ByVal LockID As String) As String
        Try
            Using doc As BCDocument = Repository.GetFSObject(DocumentID)
                doc.LockID = LockID
            End Using
            Return ""    'success
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function


    ''' <summary>
    ''' Runs in a separate transaction that is committed here, so the lock and the log line are
    ''' saved together. Errors are not caught and reach the caller, and an empty comment adds no log
    ''' entry.
    ''' </summary>
    Public Function SetLockIDRemote(ByVal DocumentID As String, ByVal LockID As String, ByVal Comment As String) As String
        Using tmpRe As BCRepository = Repository.NewTransaction
            Using doc As BCDocument = tmpRe.GetFSObject(DocumentID)
                doc.LockID = LockID
                If Not String.IsNullOrEmpty(Comment) Then doc.Workflow.AddToLogWithTimeStamp(Comment)
            End Using
            tmpRe.Commit()
        End Using
        Return ""    'success
    End Function

    ''' <summary>
    ''' Writes the modified-by property straight into the database property set. Failures return the
    ''' message.
    ''' </summary>
    Public Function SetModifiedBy(ByVal DocID As String, ByVal Person As String) As String
        Try
            Using doc As BCDocument = Repository.GetFSObject(DocID)
                doc.Extendable.SetAttribute(PropertyLocationKind.Database, PropertyEffectivityKind.RuntimeOnce, "AMFSOBJECTPROPERTYSET._MODIFIEDBY", Person)
            End Using
            Return ""
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Returns the workflow log text; any failure, including an unknown ID, returns Nothing instead
    ''' of a message.
    ''' </summary>
    Public Function WorkflowLog(ByVal DocumentID As String) As String
        Try
            Dim ret As Object
            Using doc As BCDocument = Repository.GetFSObject(DocumentID)
                ret = doc.Workflow.Log
            End Using
            Return ret
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Replaces the whole log. It is cleared, then one entry is added per CRLF-separated line, so
    ''' "a" CRLF "b" gives two entries. A trailing CRLF, or an empty or Nothing log, adds an empty
    ''' entry.
    ''' </summary>
    Public Function SetWorkflowLog(ByVal DocumentID As String, ByVal Log As String) As String
        Try
            Using doc As BCDocument = Repository.GetFSObject(DocumentID)
                With doc.Workflow
                    .ClearLog()
                    For Each logrow As String In Split(Log, vbNewLine)
                        .AddToLog(logrow)
                    Next
                End With
            End Using
            Return ""    'success
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function


    '   1 + 6 + 2 + 2 + 3 
    Public Function InitiateTransfer(ByVal DocID As String, _
                              ByVal TargetShare As String, _
                              ByVal TransferOwnership As Boolean, _
                              ByVal OnSchedule As Boolean, _
                              ByVal Enlistment As Boolean, _
                              ByVal EMailAddress As String, _
                              ByVal EMailText As String, _
                              ByVal FileName As String, _
                              Optional ByVal Options As String = "", _
                              Optional ByVal NextToDoPerson As String = "", _
                              Optional ByVal NextManager As String = "", _
                              Optional ByVal Comment As String = "") As Object
        ' Clears the document's last-transfer rows, then records a transfer to TargetShare in
        ' Transfers by reusing, re-arming or inserting a row. When Enlistment is set, it also adds
        ' TargetShare to the document's collaborating shares. Returns "" or the exception message.
        Try
            Dim ALLALIOBrefcaseName As String = ""
            Dim Pending As Boolean = True
            ' OA date 0 (30 December 1899) is stored as the transfer date of a transfer that has
            ' not happened yet.
            Dim TransferDate As Date = Date.FromOADate(0)
            Dim Success As Boolean = False

            Using tp As New BCServiceProvider(Repository)
                Using m As New BCSMetadata(tp)

                    'Delete rows from ALLALIOLastTransferDate
                    Using tbl As BCSTable = m.Vault.Table("ALLALIOLastTransferDate")
                        ' Removes the rows for this document for every share, not only
                        ' TargetShare.
                        tbl.DeleteValues("DocumentID", DocID)
                    End Using

                    Dim WorkPackgeID As String = ""
                    ' The work package name, not its ID, goes into WorkPackageID. RequestToSend
                    ' stores the same name, so rows written by both paths match.
                    If Not Repository.CurrentWorkPackage Is Nothing Then WorkPackgeID = Repository.CurrentWorkPackage.Name
                    ' ActionDate is stored in GMT.
                    Dim _tstamp As Date = m.Vault.ServerTimeGMT 'GMT


                    'SECOND, insert into TRANSFERS table, to which workareas this goes
                    Using tblTransfers As BCSTable = m.Vault.Table("Transfers")

                        Dim InsertRow As Boolean = True

                        Dim insCols() As String = {"MainDocumentID", "WorkPackageID", "TargetShare", "Pending", "OnSchedule", "TransferOwnership", "Enlist"}
                        ' Flags are matched as -1/0. A row identical to this request that is
                        ' already pending (-1) means nothing has to change.
                        Dim insVals() As Object = {DocID, WorkPackgeID, TargetShare, -1, IIf(OnSchedule, -1, 0), IIf(TransferOwnership, -1, 0), IIf(Enlistment, -1, 0)}
                        Dim retCols() As String = {"MainDocumentID", "TargetShare", "Pending", "OnSchedule", "TransferOwnership", "Enlist"}
                        Dim exist_values(,) As Object = tblTransfers.GetValues(insCols, insVals, retCols)
                        'pending,OnSchedule,TransferOwnership,
                        If exist_values.Length > 0 Then
                            InsertRow = False
                        Else
                            'If there is a SCHEDULED transfer. we still update schedule status
                            insCols = New String() {"MainDocumentID", "WorkPackageID", "TargetShare", "Pending", "OnSchedule", "TransferOwnership", "Enlist"}
                            ' Second lookup: the same row but not pending (0), for example a
                            ' finished or scheduled one, is set back to pending with the new
                            ' notification data.
                            insVals = New Object() {DocID, WorkPackgeID, TargetShare, 0, IIf(OnSchedule, -1, 0), IIf(TransferOwnership, -1, 0), IIf(Enlistment, -1, 0)}
                            retCols = New String() {"MainDocumentID", "TargetShare", "Pending", "OnSchedule", "TransferOwnership", "Enlist"}
                            exist_values = tblTransfers.GetValues(insCols, insVals, retCols)
                            'pending,OnSchedule,TransferOwnership,
                            If exist_values.Length > 0 Then
                                ' When a next to-do person is given, NextToDoPerson, NextManager
                                ' and Comment are overwritten too; otherwise those columns keep
                                ' their old values.
                                If Len(NextToDoPerson) > 0 Then
                                    insCols = New String() {"MainDocumentID", "WorkPackageID", "TargetShare", "Pending", "OnSchedule", "TransferOwnership", "Enlist"}
                                    insVals = New Object() {DocID, WorkPackgeID, TargetShare, 0, IIf(OnSchedule, -1, 0), IIf(TransferOwnership, -1, 0), IIf(Enlistment, -1, 0)}
                                    Dim updCols() As String = {"Pending", "BriefcasePath", "TransferDate", "Success", "NotificationEMail", "NotificationMessage", "Options", "NextToDoPerson", "NextManager", "Comment", "ActionDate"}
                                    Dim updVals() As Object = {-1, ALLALIOBrefcaseName, TransferDate, Success, EMailAddress, EMailText, Options, NextToDoPerson, NextManager, Comment, _tstamp}
                                    tblTransfers.UpdateValues(insCols, insVals, updCols, updVals)
                                Else
                                    insCols = New String() {"MainDocumentID", "WorkPackageID", "TargetShare", "Pending", "OnSchedule", "TransferOwnership", "Enlist"}
                                    insVals = New Object() {DocID, WorkPackgeID, TargetShare, 0, IIf(OnSchedule, -1, 0), IIf(TransferOwnership, -1, 0), IIf(Enlistment, -1, 0)}
                                    Dim updCols() As String = {"Pending", "BriefcasePath", "TransferDate", "Success", "NotificationEMail", "NotificationMessage", "Options", "ActionDate"}
                                    Dim updVals() As Object = {-1, ALLALIOBrefcaseName, TransferDate, Success, EMailAddress, EMailText, Options, _tstamp}
                                    tblTransfers.UpdateValues(insCols, insVals, updCols, updVals)
                                End If
                                InsertRow = False

                            ElseIf TransferOwnership Then
                                'Data for delete is (DocumentID,TargetShare,Pending,TransferOwnership)
                                insCols = New String() {"MainDocumentID", "Pending", "TransferOwnership"}
                                ' An ownership transfer with no matching row first removes every
                                ' pending ownership row for this document, whatever its share or
                                ' work package, so the new row below is the only one.
                                insVals = New Object() {DocID, -1, -1}
                                'Look if a table has a row
                                exist_values = tblTransfers.GetValues(insCols, insVals, "TargetShare")

                                'CHeck to prevent surprises
                                If exist_values.Length > 0 Then
                                    'Delete the row
                                    tblTransfers.DeleteValues(insCols, insVals)
                                    InsertRow = True
                                End If
                            End If
                        End If

                        ' InsertRow is still True here whenever neither lookup found a row.
                        If InsertRow Then
                            Dim iCols As Object
                            Dim iVals As Object
                            ' Same column rule as the update branch: the three next-person columns
                            ' are written only when NextToDoPerson is given.
                            If Len(NextToDoPerson) > 0 Then
                                iCols = New String() {"MainDocumentID", "WorkPackageID", "TargetShare", "BriefcasePath", "Pending", "OnSchedule", "TransferDate", "Success", "TransferOwnership", "Enlist", "DocName", "NotificationEMail", "NotificationMessage", "Options", "NextToDoPerson", "NextManager", "Comment", "ActionDate"}
                                iVals = New Object() {DocID, WorkPackgeID, TargetShare, ALLALIOBrefcaseName, Pending, OnSchedule, TransferDate, Success, TransferOwnership, Enlistment, FileName, EMailAddress, EMailText, Options, NextToDoPerson, NextManager, Comment, _tstamp}
                            Else
                                iCols = New String() {"MainDocumentID", "WorkPackageID", "TargetShare", "BriefcasePath", "Pending", "OnSchedule", "TransferDate", "Success", "TransferOwnership", "Enlist", "DocName", "NotificationEMail", "NotificationMessage", "Options", "ActionDate"}
                                iVals = New Object() {DocID, WorkPackgeID, TargetShare, ALLALIOBrefcaseName, Pending, OnSchedule, TransferDate, Success, TransferOwnership, Enlistment, FileName, EMailAddress, EMailText, Options, _tstamp}
                            End If
                            tblTransfers.AddValues(iCols, iVals)
                        End If

                        If Enlistment Then
                            'If not already a collaborator, then become one.
                            Dim GroupNameColumn2 As String = "GroupName"
                            ' True when ALLALIOShares has a GroupName column (case-insensitive).
                            ' It selects between plain share names and group-aware "$Group;"
                            ' entries below; it does not test the target share itself.
                            Dim IsInGroup As Boolean = False
                            Using tblALLALIOShares As BCSTable = m.Vault.Table("ALLALIOShares")
                                Dim colinfo = tblALLALIOShares.ColumnsInfo
                                ' ColumnsInfo is indexed (attribute, column), and attribute 0 is
                                ' the column name.
                                For colnum As Integer = 0 To UBound(colinfo, 2)
                                    If UCase(colinfo(0, colnum)) = UCase(GroupNameColumn2) Then
                                        IsInGroup = True
                                        Exit For
                                    End If
                                Next
                            End Using

                            Using doc2 As BCDocument = Repository.GetFSObject(DocID)
                                Using properties As BCPropertyCollection = doc2.LoadProperties("Custom")
                                    Dim ncs As String = properties("ALLALIOCollaboratingShares").Value.ToString
                                    If Not IsInGroup Then 'without group name

                                        If String.IsNullOrEmpty(ncs) Then ncs = ""
                                        'Normalise to have only one GROUP name based on the SCHEDULED funtion 
                                        If InStr(";" & ncs, ";" & TargetShare & ";") = 0 Then
                                            ' An empty list first gets this vault's own share, so
                                            ' the document lists its home site next to the target.
                                            If ncs = "" Then ncs = GetThisVaultShareName() & ";"
                                            ncs = ncs & TargetShare & ";"
                                            ' The list is sorted before saving and saved only when
                                            ' a share was added.
                                            properties("ALLALIOCollaboratingShares").Value = SortDelimitedString(ncs)
                                            doc2.SaveProperties(properties)
                                        End If
                                    Else

                                        Dim bAdd2 As Boolean = True
                                        If Len(ncs) > 0 Then
                                            ' The group-aware check treats a site as present when
                                            ' its "$Group;" token is already listed.
                                            If IsSiteInCollaboratingShares2(ncs, TargetShare) = True Then bAdd2 = False
                                        End If
                                        If bAdd2 = True Then
                                            If ncs = "" Then
                                                ncs = GetThisVaultShareName() & ";"
                                                ' This vault's own share is normalized too, so a
                                                ' grouped home site becomes its "$Group;" token.
                                                ncs = NormalizeShare2(ncs, GetThisVaultShareName())
                                            End If
                                            ncs = ncs & TargetShare & ";"
                                            ' For example, "Home;" plus "SiteB" in group "Asia"
                                            ' gives "Home;SiteB;", which NormalizeShare2 turns
                                            ' into "Home;$Asia;".
                                            ncs = NormalizeShare2(ncs, TargetShare)
                                            properties("ALLALIOCollaboratingShares").Value = SortDelimitedString(ncs)
                                            doc2.SaveProperties(properties)
                                        End If
                                    End If
                                End Using
                            End Using
                        End If

                    End Using
                End Using
            End Using

            ' Success is the empty string; any exception above returns its message.
            Return ""    'success
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ' Workareas are still being used in Meridian 9.5.
    Public Function RequestToSend(ByVal DocumentID As String, ByVal RemoteShare As String) As String
        ' Validates the share, records a pending send through AddTransfer, stamps the document's
        ' last property update and clears ModifiedDate for the share. On success it returns a
        ' sentence with the local server time, not "".
        Try
            Dim ThisVaultName As String = GetCurrentWorkAreaName()
            Using tp As New BCServiceProvider(Repository)
                Using m As New BCSMetadata(tp)
                    Dim v As BCSVault = m.Vault
                    'Just check that if the site can be found from ALLALIOShares
                    If v.Table("ALLALIOShares").GetValues("ShareName", RemoteShare).Length = 0 Then
                        Return String.Format("Unknown share name: '{0}'", RemoteShare)
                    End If
                    ' AddTransfer returns False when a pending row for this document, work area
                    ' and share blocks a new request.
                    If Not AddTransfer(v, DocumentID, "", RemoteShare, ThisVaultName) Then
                        Return String.Format("There is already pending transfer to '{0}'", RemoteShare)
                    End If

                    '2014-06-20
                    'same transaction ---------------------------------------
                    'The insert into Transfers removes the row
                    'and delete and insertintotransfer has to be called in same Trnasaction
                    'lastpropertyupdate has to be set here 
                    SetLastPropertyUpdate(DocumentID)
                    ' Runs after the Transfers row exists, and touches only rows that are not in
                    ' transit.
                    SetLastModifiedNull(DocumentID, RemoteShare)
                    '-------------------------------------------------------------

                    Return "Transfer has been initiated at " & Repository.ServerTime.ToLocalTime
                End Using
            End Using
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Stamps Custom.ALLALIOLastPropertyUpdate with the server time through a clone, and commits
    ''' that clone here.
    ''' </summary>
    Private Sub SetLastPropertyUpdate(ByVal DocumentID As String)
        Using tmpRe As BCRepository = Repository.Clone 'REPOSITORY ALLALIO
            Using doc As BCDocument = tmpRe.GetFSObject(DocumentID)
                tmpRe.SavePropertyValue(doc, "Custom.ALLALIOLastPropertyUpdate", Repository.ServerTime)
            End Using
            tmpRe.Commit()
        End Using
    End Sub


    ''' <summary>
    ''' Sets ModifiedDate to DateTime.MinValue for the document's rows on this share where InTransit
    ''' is False; in-transit rows keep their date.
    ''' </summary>
    Private Sub SetLastModifiedNull(ByVal DocumentID As String, ByVal targetShare As String)
        Using tp As New BCServiceProvider(Repository)
            Using m As New BCSMetadata(tp)
                Using tblTransferDate As BCSTable = m.Vault.Table("ALLALIOLastTransferDate")
                    tblTransferDate.UpdateValues( _
                           New String() {"[DocumentID]", "[TargetShare]", "[InTransit]"}, _
                           New Object() {DocumentID, targetShare, False}, _
                           "[ModifiedDate]", DateTime.MinValue)
                End Using
            End Using
        End Using
    End Sub

    ' Workareas are still being used in Meridian 9.5.
    Private Function GetCurrentWorkAreaName() As String
        ' Returns the current work package name, or "" at top level. This is the value stored as
        ' WorkPackageID in Transfers.
        Dim _result As String
        If Not Repository.CurrentWorkPackage Is Nothing Then
            _result = Repository.CurrentWorkPackage.Name
        Else
            _result = ""
        End If

        Return _result

    End Function

    ''' <summary>
    ''' Records a pending send for the document, work package and share. A non-pending row, or a
    ''' pending row that is scheduled without ownership, is turned into a plain pending send; no row
    ''' means a new one is added. Returns True in those cases and False for any other pending row.
    ''' </summary>
    Public Function AddTransfer( _
                    ByVal vault As BCSVault, _
                    ByVal DocumentID As String, _
                    ByVal DocumentName As String, _
                    ByVal RemoteShare As String, _
                    ByVal WorkPackgeID As String) As Boolean

        Using tblTransfers As BCSTable = vault.Table("Transfers")
        ' The result is (column, row) in the listed order; only the first row is read.
        Dim prev(,) As Object = tblTransfers.Select("[Pending],[OnSchedule],[TransferOwnership]", "MainDocumentID=? AND WorkPackageID=? AND TargetShare=?", Nothing, Nothing, Nothing, New Object() {DocumentID, WorkPackgeID, RemoteShare})

        Dim Pending, OnSchedule, TransferOwnership As Boolean
        If prev.Length > 0 Then
            Pending = prev(0, 0)
            OnSchedule = prev(1, 0)
            TransferOwnership = prev(2, 0)
            ' Pending False always qualifies. Pending True qualifies only when OnSchedule is True
            ' and TransferOwnership is False, so a pending ownership or immediate transfer returns
            ' False.
            If Not Pending Or (Pending And OnSchedule And Not TransferOwnership) Then
                ' Clears the ownership, enlist and schedule flags, marks the row pending, unsent
                ' and unsuccessful, and sets ActionDate to GMT now.
                tblTransfers.UpdateValues({"MainDocumentID", "WorkPackageID", "TargetShare"},
                         {DocumentID, WorkPackgeID, RemoteShare}, {"[Pending]", "TransferOwnership", "Enlist", "OnSchedule", "ActionDate", "Success"},
                         New Object() {True, False, False, False, vault.ServerTimeGMT, False})
                Return True
            End If
        Else
            ' RequestToSend passes "" as DocumentName, so DocName stays empty for rows created
            ' from there.
            tblTransfers.AddValues({"MainDocumentID", "WorkPackageID", "TargetShare", "Pending", "OnSchedule", "TransferOwnership", "Enlist", "DocName", "ActionDate", "Success"},
                                                New Object() {DocumentID, WorkPackgeID, RemoteShare, True, False, False, False, DocumentName, vault.ServerTimeGMT, False})
            Return True
        End If
        End Using

        ' Reached only when an existing pending row blocked the request.
        Return False


    End Function

    ' Workareas are still being used in Meridian 9.5.
    Public Function RequestOwner(ByVal DocumentID As String, ByVal RemoteShare As String, ByVal Email As String, ByVal MessageText As String, ByVal NoRefs As Boolean) As String
        ' Checks that ownership may be claimed, records the transfer request for the to-do person,
        ' and then locks the document as "Transfer Pending" in a committed transaction. Each
        ' refusal returns a sentence, and success returns a sentence with the time.
        Try
            Using Doc As BCDocument = Repository.GetFSObject(DocumentID)
                ' Already held by a transfer; the message shows the lock text without the
                ' "$ALLALIO\" prefix.
                If Left(Doc.LockID, 8) = "$ALLALIO" Then
                    Return String.Format("Document is locked in '{0}'", Replace(Doc.LockID, "$ALLALIO\", ""))
                End If

                Dim account As String = RemoteShare
                Dim todoperson As String = String.Empty
                Dim manager As String = String.Empty

                ' RemoteShare can be "Site;person". "SiteB;user1" gives account "SiteB" and to-do
                ' person "user1", and empty entries are dropped.
                Dim s() As String = RemoteShare.Split(New Char() {";"}, StringSplitOptions.RemoveEmptyEntries)
                If s.Length > 0 Then
                    account = s(0)
                End If

                'Check administrative lock
                Dim OwnershipLocked As Object = Repository.LoadPropertyValue(Doc, "Custom.ALLALIOOwnershipLocked")
                If TypeOf OwnershipLocked Is Boolean AndAlso OwnershipLocked Then
                    Return String.Format("Ownership locked manually")
                End If

                ' A document that is neither released nor restricted may be claimed only by naming
                ' its current to-do person (case-insensitive). The workflow manager is then
                ' carried along.
                If (Not Doc.Workflow.Status = DocumentWorkflowFlags.DOCWF_RELEASED) And (Not Doc.Workflow.Status = DocumentWorkflowFlags.DOCWF_RESTRICTED) Then
                    If s.Length > 1 Then
                        todoperson = s(1)
                        If String.Compare(Doc.Workflow.TodoPerson, todoperson, True).Equals(0) Then
                            manager = Doc.Workflow.Manager
                        Else
                            Return String.Format("Not allowed, document is under change by '{0}'.", Doc.Workflow.TodoPerson)
                        End If
                    Else
                        Return String.Format("Document is not released")
                    End If
                End If

                Using tp As New BCServiceProvider(Repository)
                    Using m As New BCSMetadata(tp)
                        Dim vault As BCSVault = m.Vault

                        'Check first if the site can be found from ALLALIOShares
                        Dim siteOptions As New Text.StringBuilder
                        ' The options string starts with "NOREFS" or stays empty.
                        siteOptions.Append(IIf(NoRefs, "NOREFS", ""))

                        ' If a hub share exists and is neither this vault nor the requested share,
                        ' the request goes to the hub with NEXTOWNER=<share>. For example, hub
                        ' "Hub" and account "SiteC" give options " NEXTOWNER=SiteC" (or "NOREFS
                        ' NEXTOWNER=SiteC") and account "Hub". The ALLALIOShares check runs only
                        ' when no hub is used.
                        Dim nextShare As String = tableALLALIOShares.GetHubShare(vault)
                        If Not String.IsNullOrEmpty(nextShare) AndAlso Not String.Equals(nextShare, GetThisVaultShareName, StringComparison.InvariantCultureIgnoreCase) AndAlso Not String.Equals(nextShare, account, StringComparison.InvariantCultureIgnoreCase) Then
                            siteOptions.Append(" ")
                            siteOptions.Append(String.Format("NEXTOWNER={0}", account))
                            account = nextShare
                        ElseIf vault.Table("ALLALIOShares").GetValues("ShareName", account).Length = 0 Then
                            Return String.Format("Unknown share name: '{0}'", account)
                        End If

                        Dim workareaName As String = GetCurrentWorkAreaName()
                        ' The date argument is Date.MinValue and the flag is False.
                        tableTransfers.InitTransferToDoPerson(vault, DocumentID, Doc.DisplayName, workareaName,
                                               account, siteOptions.ToString(), todoperson, manager,
                                               String.Empty, Date.MinValue, False, Email, MessageText)

                        'Lock & Log Owner Request
                        Dim ownertransferRemote As String = String.Format("Transfer ownership is claimed from '{0}'", account)
                        ' Uses the account after hub routing, so a routed request shows the hub
                        ' name in the lock.
                        Dim newlockRemote As String = String.Format("$ALLALIO\{0}:Transfer Pending", account)
                        ' SetLockIDRemote commits its own transaction and adds the claim message
                        ' to the workflow log.
                        SetLockIDRemote(Doc.ID, newlockRemote, ownertransferRemote)

                        Return String.Format("Transfer ownership has been initiated at {0}.", Repository.ServerTime.ToLocalTime)
                    End Using
                End Using
            End Using
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ' Workareas are still being used in Meridian 9.5.
    Public Function AddShareName(ByVal DocumentID As String, ByVal NewShareToAdd As String) As String
        ' Merges NewShareToAdd into the document's collaborating shares through a clone and
        ' commits it. Returns "" or the exception message.
        Try
            Using clonedRepository As BCRepository = Repository.Clone  'REPOSITORY ALLALIO

                Using doc As BCDocument = clonedRepository.GetFSObject(DocumentID)
                    ' Reads through Repository although the document came from the clone; a
                    ' missing value becomes Nothing.
                    Dim current As String = CType(Repository.LoadPropertyValue(doc, "Custom.ALLALIOCollaboratingShares"), String)
                    Dim new_value As String = MergeDelimitedStrings1(NewShareToAdd, current)
                    ' Saves only when the merge changed the text, ignoring case.
                    If Not new_value.Equals(current, StringComparison.OrdinalIgnoreCase) Then
                        clonedRepository.SavePropertyValue(doc, "Custom.ALLALIOCollaboratingShares", new_value)
                    End If
                End Using

                ' The commit runs even when nothing was saved.
                clonedRepository.Commit()
            End Using

            Return ""    'success
        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ' Workareas are still being used in Meridian 9.5.
    Public Function GetDocumentIDWithGlobalID(ByVal GlobalID As String) As String
        ' Unlike the Repository call it wraps, failures return Nothing.
        Try
            Return Repository.GetDocumentIDWithGlobalID(GlobalID)
        Catch ex As Exception
            Return Nothing
        End Try
    End Function

    ''' <summary>
    ''' Copies the rows of the same-named table from SourceShare into this vault. With OwnerColumn
    ''' set, the rows owned by SourceShare are replaced as a whole. Without it, each remote row
    ''' replaces the local rows with the same primary-key values. Returns "" or the error message.
    ''' </summary>
    Public Function UpdateTable(ByVal tableName As String, ByVal SourceShare As Object, ByVal PrimaryKeyColumns As Object, ByVal OwnerColumn As String) As String
        Dim args2(5) As Object
        args2(0) = tableName
        ' With no owner column, the remote side gets no filter and returns the whole table.
        If String.IsNullOrEmpty(OwnerColumn) Then
            args2(1) = Nothing
            args2(2) = Nothing
        Else
            args2(1) = OwnerColumn
            args2(2) = SourceShare
        End If
        args2(3) = Nothing
        args2(4) = True
        args2(5) = PrimaryKeyColumns

        ' The argument array goes to ALLALIOGetValues on the remote share: table name, owner
        ' column and share (or Nothing), Nothing, True, and the primary-key column names.
        Try
            'Get the values from the remote table
            Dim res As Object = CallRemote(SourceShare, "", "ALLALIOGetValues", args2)

            Dim values(,) As Object = Nothing

            ' CallRemote returns a message string on failure, so a non-array result is turned into
            ' an error carrying that text.
            If IsArray(res) Then
                values = res
                If values.Length = 0 Then
                    Err.Raise(1, , String.Format("Could not get values from table '{0}' on share {1}", tableName, SourceShare))
                End If
            Else
                Err.Raise(1, , String.Format("Could not get values from table '{0}' on share {1}: {2}", tableName, SourceShare, res))
            End If

            Using tp As New BCServiceProvider(Repository)
                Using m As New BCSMetadata(tp)
                    Using t As BCSTable = m.GetTable(tableName)
                        Dim columnInfo As Object = t.ColumnsInfo

                        ' Values are indexed (column, row) and copied by position into the local
                        ' column names. Both tables must therefore have the same number of columns
                        ' in the same order.
                        If UBound(columnInfo, 2) <> UBound(values, 1) Then
                            Err.Raise(2, , String.Format("Number of columns does not match with remote table"))
                        End If

                        If OwnerColumn = "" Then
                            'Primary keys
                            'First match the primary keys
                            Dim _key_indexes(UBound(PrimaryKeyColumns)) As Long
                            Dim _values_out(UBound(values, 1)) As Object
                            Dim i2 As Integer, i1 As Long
                            ' Maps each primary-key name to its local column position. A name that
                            ' matches no column leaves its index at 0, the first column.
                            For i As Integer = LBound(columnInfo, 2) To UBound(columnInfo, 2)
                                For i1 = LBound(PrimaryKeyColumns) To UBound(PrimaryKeyColumns)
                                    'columnInfo(0, colnum), 0 means we give the column name
                                    If columnInfo(CType(0, SColumnInfo), i) = PrimaryKeyColumns(i1) Then
                                        _key_indexes(i1) = i
                                    End If
                                Next
                            Next

                            'As long as values like to copy contain key columns
                            'Delete values in target table
                            For c = LBound(values, 2) To UBound(values, 2)
                                'Delete the rows from the table
                                Dim u As Long = -1
                                ' For each remote row, only key values that are not DBNull go into
                                ' the delete criteria.
                                Dim kcols(0) As String
                                Dim _c(0) As String
                                Dim vals(0) As Object
                                For i = LBound(_key_indexes) To UBound(_key_indexes)
                                    If Not TypeOf (values(_key_indexes(i), c)) Is DBNull Then
                                        u = u + 1
                                        ' The arrays grow one slot per usable key; the first slot
                                        ' is overwritten when u becomes 0.
                                        ReDim Preserve kcols(u)
                                        ReDim Preserve vals(u)
                                        kcols(u) = PrimaryKeyColumns(i)
                                        vals(u) = values(_key_indexes(i), c)
                                    End If
                                Next
                                ' Deletes the local rows with the same key before adding the
                                ' remote row, so a repeated row replaces the local copy instead of
                                ' duplicating it.
                                t.DeleteValues(kcols, vals)

                                ' The local column names are rebuilt for every row and paired by
                                ' position with the row's values.
                                For i2 = LBound(values, 1) To UBound(values, 1)
                                    ReDim Preserve _c(i2)
                                    _c(i2) = t.ColumnsInfo(0, i2)
                                    _values_out(i2) = values(i2, c)
                                Next
                                t.AddValues(_c, _values_out)
                            Next
                        Else
                            'Delete rows with share
                            t.DeleteValues(OwnerColumn, SourceShare)
                            ' All rows of SourceShare were deleted first, so the local set becomes
                            ' the remote set. For example, 3 local rows and 2 remote rows leave 2.
                            Dim cc(0) As String
                            For c = LBound(values, 2) To UBound(values, 2)
                                Dim _values_out(UBound(values, 1)) As Object
                                For i = LBound(values, 1) To UBound(values, 1)
                                    ReDim Preserve cc(i)
                                    cc(i) = t.ColumnsInfo(0, i)
                                    _values_out(i) = values(i, c)
                                Next
                                t.AddValues(cc, _values_out)
                            Next
                        End If
                        ' Success; any Err.Raise above arrives in the handler as its message.
                        Return ""
                    End Using
                End Using
            End Using

        Catch ex As Exception
            Return ex.Message
        End Try
    End Function

    ''' <summary>
    ''' Returns column 0 of the first row of ThisVaultShareName. An empty table makes the index
    ''' throw.
    ''' </summary>
    Private Function GetThisVaultShareName() As String
        Using tp As New BCServiceProvider(Repository)
            Using m As New BCSMetadata(tp)
                Using t As BCSTable = m.Vault.Table("ThisVaultShareName")
                    Return t.GetValues()(0, 0).ToString
                End Using
            End Using
        End Using
    End Function

    'shares (eg.  EnglishSite;$DomestOffices;$AsianOffices;$NAOffices)
    'sharename (eg. EnglishSite)
    '            is sharename a group name?
    ' 
    Private Function NormalizeShare2(ByVal shares As String, ByVal sharename As String) As String
        ' Adds one share to a ';'-terminated list, matching case-insensitively. A share in a group
        ' is replaced by its "$Group;" token: "Home;SiteB;" with SiteB in group "Asia" gives
        ' "Home;$Asia;". An ungrouped share is appended as "name;" when it is missing.
        Dim Position As Long
        Dim groupName As String = GetGroupNameForShare(sharename)
        sharename = sharename & ";"
        'Is shareName in Shares?
        Position = InStr(1, shares, sharename, 1)
        If Len(groupName) > 0 Then
            'Remove if exist
            If Position > 0 Then
                ' Replace with text comparison removes every occurrence of "name;".
                shares = Replace(shares, sharename, "", , , 1)
            End If
            groupName = "$" & groupName & ";"
            ' The group token is added only once.
            If InStr(1, shares, groupName, 1) = 0 Then
                shares = shares & groupName
            End If

        ElseIf Position = 0 Then 'No group name
            shares = shares & sharename
        End If
        Return shares
    End Function

    'Returns group name for site name

    Private Function GetGroupNameForShare(ByVal SiteName As String) As String
        ' Returns GroupName of the first ALLALIOShares row with this ShareName, or "" when there
        ' is none. A DBNull group also gives "", through ToString.
        Using tp As New BCServiceProvider(Repository)
            Using m As New BCSMetadata(tp)
                Using t As BCSTable = m.Vault.Table("ALLALIOShares")
                    Dim v(,) As Object
                    v = t.GetValues("[ShareName]", SiteName, "[GroupName]")
                    If v.Length > 0 Then
                        Return v(0, 0).ToString
                    Else
                        Return ""
                    End If
                End Using
            End Using
        End Using
    End Function

    ' Workareas are still being used in Meridian 9.5.
    Public Function IsSiteInCollaboratingShares2(ByVal CollaboratingShares As String, ByVal SiteName As String) As Boolean
        ' A grouped site counts as present when its "$Group;" token is in the list. Otherwise a
        ' ';' is prepended so the first entry also matches as ";name;". Both checks ignore case.
        Dim groupName As String = GetGroupNameForShare(SiteName)
        If Len(groupName) > 0 Then
            Return InStr(1, CollaboratingShares, "$" & groupName & ";", 1) > 0
        Else
            Return InStr(1, ";" & CollaboratingShares, ";" & SiteName & ";", 1) > 0
        End If
    End Function

    ''' <summary>
    ''' Maps Nothing to "" and returns any other value unchanged, including DBNull.
    ''' </summary>
    Private Function Null2Empty(ByVal vs As Object) As Object
        If vs Is Nothing Then Return ""
        Return vs
    End Function

End Class
