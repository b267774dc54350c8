' Queues and maintains requests to copy a document to a remote share, held as rows of the
' Transfers vault table keyed by document, work package, target share and the Pending, OnSchedule,
' TransferOwnership and Enlist flags. InitTransferToDoPerson, AddRecordToCreateBriefcase and
' InitiateTransfer follow one pattern: look for a matching row, update it in place if found,
' insert a new one otherwise, and settle clashes with an ownership transfer of the same document
' that is already pending. The last two also reset or delete the document's
' ALLALIOLastTransferDate rows first, and CleanTableTransfers removes every Transfers row of a
' document. Flags are matched as -1 and 0 in GetValues criteria and as True and False in Select
' and UpdateValues calls.
Imports FenveTor.InnoCielo

Module tableTransfers

    ''' <summary>
    ''' Holds six of the Transfers key columns; colPending is not among them.
    ''' </summary>
    Private AllColumns As String() = New String() {Transfers.colDocumentID, Transfers.colWorkPackageID, Transfers.colTargetShare, Transfers.colOnSchedule, Transfers.colTransferOwnership, Transfers.colEnlist}

    ''' <summary>
    ''' Names of the Transfers table and its key columns, shared by the queries in this module;
    ''' other columns such as Options, ActionDate or Success are written as literal strings inside
    ''' the calls.
    ''' </summary>
    Public Class Transfers
        Public Const TABLE As String = "Transfers"
        Public Const colDocumentID As String = "MainDocumentID"
        Public Const colWorkPackageID As String = "WorkPackageID"
        Public Const colTargetShare As String = "TargetShare"
        Public Const colPending As String = "Pending"
        Public Const colOnSchedule As String = "OnSchedule"
        Public Const colTransferOwnership As String = "TransferOwnership"
        Public Const colEnlist As String = "Enlist"

    End Class

    ''' <summary>
    ''' Queues an ownership transfer of a document to RemoteShare for a next to-do person. It
    ''' refuses when any ownership transfer of the document is already pending, turns a pending
    ''' enlistment to the same share into an ownership transfer, queues again an earlier ownership
    ''' row for that share and enlist flag, and otherwise inserts a new pending row. TransferDate
    ''' receives CritUpdate and ActionDate the vault's GMT server time.
    ''' </summary>
    Public Sub InitTransferToDoPerson(ByVal vault As Meridian.Scripting.BCSVault, _
                           ByVal DocumentID As String, _
                           ByVal DocumentName As String, _
                           ByVal Workarea As String, _
                           ByVal RemoteShare As String, _
                           ByVal strOptions As String, _
                           ByVal NextTodoPerson As String, _
                           ByVal NextManager As String, _
                           ByVal Comment As String, _
                           ByVal CritUpdate As Date, _
                           ByVal bEnlist As Boolean, _
                           ByVal Email As String, ByVal MessageText As String)

        Try
            'Validate if Document has transfer ownership to the selected share pending.
            If vault.Table(Transfers.TABLE).Select( _
                                "[TargetShare]", _
                                Transfers.colDocumentID & "=?" & " AND " & Transfers.colTransferOwnership & "=?" & " AND " & Transfers.colPending & "=?", _
                                Nothing, _
                                Nothing, _
                                Nothing, _
                                New Object() {DocumentID, True, True}).Length > 0 Then
                ' The check ignores the target share, so a pending ownership transfer to any share
                ' blocks the request; the message is formatted with the requested share.
                ' ApplicationException is not an ArgumentException, so it passes the catch
                ' handlers below unchanged.
                Throw New ApplicationException(String.Format(My.Resources.ALLALIOCollaborationStatusResources.Document_is_pending_transfer_ownership, RemoteShare))
            End If

            ' A pending enlistment of the document to the same share becomes an ownership
            ' transfer: TransferOwnership is set True and the next person, manager, comment and
            ' both dates are overwritten, while Pending stays True.
            If vault.Table(Transfers.TABLE).Select( _
                                   "[Pending]", _
                                   Transfers.colDocumentID & "=?" & " AND " & Transfers.colTargetShare & "=?" & " AND " & Transfers.colEnlist & "=?" & " AND " & Transfers.colPending & "=?", _
                                   Nothing, _
                                   Nothing, _
                                   Nothing, _
                                   New Object() {DocumentID, RemoteShare, True, True}).Length > 0 Then
                ' Have to update Transfer of CheckOut
                vault.Table(Transfers.TABLE).UpdateValues(New String() {Transfers.colDocumentID, Transfers.colTargetShare, Transfers.colEnlist, Transfers.colPending}, _
                                                    New Object() {DocumentID, RemoteShare, True, True}, _
                                                    New String() {Transfers.colTransferOwnership, "Options", "NextTodoPerson", "NextManager", "Comment", "TransferDate", "ActionDate"}, _
                                                    New Object() {True, strOptions, NextTodoPerson, NextManager, Comment, CritUpdate, vault.ServerTimeGMT})
            Else
                ' Reached only when no ownership transfer of the document is pending, so a row
                ' found here with TransferOwnership True and the requested enlist flag is a
                ' non-pending one that gets queued again.
                If vault.Table(Transfers.TABLE).Select( _
                                Transfers.colPending, _
                                Transfers.colDocumentID & "=?" & " AND " & Transfers.colTargetShare & "=?" & " AND " & Transfers.colTransferOwnership & "=?" & " AND " & Transfers.colEnlist & "=?", _
                                Nothing, _
                                Nothing, _
                                Nothing, _
                                New Object() {DocumentID, RemoteShare, True, bEnlist}).Length > 0 Then

                    ' Queuing again sets Pending back to True and Success to False, so the row is
                    ' processed as a fresh request.
                    vault.Table(Transfers.TABLE).UpdateValues(New String() {Transfers.colDocumentID, Transfers.colTargetShare, Transfers.colTransferOwnership, Transfers.colEnlist}, _
                                                        New Object() {DocumentID, RemoteShare, True, bEnlist}, _
                                                        New String() {Transfers.colPending, "Options", "NextTodoPerson", "NextManager", "Comment", "TransferDate", "ActionDate", "Success"}, _
                                                        New Object() {True, strOptions, NextTodoPerson, NextManager, Comment, CritUpdate, vault.ServerTimeGMT, False})
                Else
                    ' WorkPackageID receives the Workarea argument, OnSchedule is False and
                    ' TransferOwnership is always True; argumentvalues must match cols position by
                    ' position, 17 entries each.
                    Dim cols As String() = New String() {Transfers.colDocumentID, Transfers.colWorkPackageID, Transfers.colTargetShare, Transfers.colPending, Transfers.colOnSchedule, Transfers.colTransferOwnership, Transfers.colEnlist, _
                        "DocName", "NotificationEMail", "NotificationMessage", "Options", "NextTodoPerson", "NextManager", "Comment", "TransferDate", "ActionDate", "Success"}
                    Dim argumentvalues As Object() = New Object() {DocumentID, Workarea, RemoteShare, True, False, True, bEnlist, DocumentName, Email, MessageText, strOptions, NextTodoPerson, NextManager, Comment, CritUpdate, vault.ServerTimeGMT, False}

                    vault.Table(Transfers.TABLE).AddValues(cols, argumentvalues)
                End If
            End If
        Catch argEx As ArgumentException
            ' Every ArgumentException from the table calls above is reported as the Transfers
            ' table not being defined, and access denial as ALLALIOTableAccessDeniedException;
            ' other exceptions propagate unchanged.
            Throw New ALLALIOTableNotDefinedException(Transfers.TABLE)
        Catch argUAEx As UnauthorizedAccessException
            Throw New ALLALIOTableAccessDeniedException(Transfers.TABLE)
        End Try
    End Sub

    ''' <summary>
    ''' Queues a copy of the current document to TargetShare, as an enlistment or with ownership
    ''' transfer, without a next to-do person. ActionDate receives ServerTime as passed in, and
    ''' DocName comes from the host's current document rather than from a parameter. When ownership
    ''' transfer is asked for while another ownership transfer of the document is pending, the user
    ''' is asked whether to delete the pending one, and whatever the answer no row is inserted in
    ''' this call.
    ''' </summary>
    Public Sub AddRecordToCreateBriefcase(ext As Meridian.Extensions.IBCExtensionHost, ByVal DocID As String, ByVal TargetShare As String, _
                                           ByVal TransferOwnership As Boolean, ByVal OnSchedule As Boolean, ByVal Enlistment As Boolean, _
                                           ByVal EMailAddress As String, ByVal EMailText As String, ByVal strOptions As String, _
                                           ByVal ServerTime As DateTime, Optional ByVal ForceUpdateContent As Boolean = False)

        ' Defaults for a new or requeued row: no briefcase path, pending, the OLE Automation zero
        ' date as TransferDate and not yet successful.
        Dim BriefcasePath As String = String.Empty
        Dim bIsPending As Boolean = True
        Dim TransferDate As Date = Date.FromOADate(0)
        Dim Success As Boolean = False

        Dim cWP As String = String.Empty

        ' Without a current work package cWP stays empty, so rows are matched and written with an
        ' empty WorkPackageID.
        If Not (ext.Repository.CurrentWorkPackage Is Nothing) Then
            cWP = ext.Repository.CurrentWorkPackage.Name
        End If
        Try
            ' Declared without a type, so it is late bound; it holds whatever the next table call
            ' returns, and its Length is resolved at run time.
            Dim dataSet
            Dim bDoThisInsert As Boolean
            ' A copy without ownership transfer resets matching ALLALIOLastTransferDate rows to
            ' Date.MinValue. Enlistments match by document and a null WorkPackageID only; other
            ' copies match by document, work package and share. ForceUpdateContent resets
            ' ModifiedDate instead of TransferDate.
            If Not TransferOwnership Then
                Dim cols() As String
                Dim values() As Object

                If Enlistment Then
                    cols = {"[DocumentID]", "[WorkPackageID]"}
                    values = {DocID, DBNull.Value}
                Else
                    cols = {"[DocumentID]", "[WorkPackageID]", "[TargetShare]"}
                    values = {DocID, cWP, TargetShare}
                End If

                dataSet = ext.ScriptObjects.Vault.Table("ALLALIOLastTransferDate").GetValues(cols, values)

                ' Only an existing match triggers the reset, so a document with no
                ' ALLALIOLastTransferDate row is left as it is.
                If IsArray(dataSet) And dataSet.Length > 0 Then

                    ext.ScriptObjects.Vault.Table("ALLALIOLastTransferDate").UpdateValues(cols, values, CStr(IIf(Not ForceUpdateContent, _
                                                            "[TransferDate]", _
                                                            "[ModifiedDate]")), Date.MinValue)
                End If
            End If

            ' Looks for a pending enlistment of the document to the same share, whatever the
            ' requested Enlistment flag and work package are.
            dataSet = ext.ScriptObjects.Vault.Table(Transfers.TABLE).Select("[Pending]", _
                                                                             Transfers.colDocumentID & "=?" & " AND " & Transfers.colTargetShare & "=?" & " AND " & Transfers.colEnlist & "=?" & " AND " & Transfers.colPending & "=?", _
                                                                            Nothing, _
                                                                            Nothing, _
                                                                            Nothing, _
                                                                            New Object() {DocID, TargetShare, True, True})

            ' Such a row ends the call: an ownership request upgrades it, and a plain copy or
            ' enlistment leaves it as it is.
            If dataSet.Length > 0 Then ' ya existe y lo est solicitando por Transfer ownership
                If TransferOwnership Then
                    ' The criteria leave out Pending and WorkPackageID, so every enlist row of
                    ' this document and share gets TransferOwnership True, the new options and the
                    ' vault's GMT server time as ActionDate.
                    ext.ScriptObjects.Vault.Table(Transfers.TABLE).UpdateValues({Transfers.colDocumentID, Transfers.colTargetShare, Transfers.colEnlist}, _
                                                                                        {DocID, TargetShare, True}, _
                                                                                        {Transfers.colTransferOwnership, "Options", "ActionDate"}, _
                                                                                        {True, strOptions, ext.ScriptObjects.Vault.ServerTimeGMT})
                End If
                'has to be enlisted, it is already there.
                Exit Sub
            End If

            ' Exact match on all seven key values with Pending -1 means the identical request is
            ' already queued. Example: document D1, work package WP, share S, not on schedule,
            ' with ownership, not enlisted gives criteria D1, WP, S, -1, 0, -1, 0; a hit exits
            ' without writing.
            dataSet = ext.ScriptObjects.Vault.Table(Transfers.TABLE).GetValues( _
                                    {Transfers.colDocumentID, Transfers.colWorkPackageID, Transfers.colTargetShare, _
                                    Transfers.colPending, Transfers.colOnSchedule, _
                                    Transfers.colTransferOwnership, Transfers.colEnlist}, _
                                    {DocID, cWP, TargetShare, -1, _
                                    IIf(OnSchedule, -1, 0), _
                                    IIf(TransferOwnership, -1, 0), _
                                    IIf(Enlistment, -1, 0)}, _
                                    {Transfers.colDocumentID, Transfers.colTargetShare, Transfers.colPending, _
                                    Transfers.colOnSchedule, Transfers.colTransferOwnership, Transfers.colEnlist})

            If IsArray(dataSet) And dataSet.Length > 0 Then
                Exit Sub
            End If

            ' Insert by default unless a requeued row or a pending ownership conflict below says
            ' otherwise.
            bDoThisInsert = True

            ' The same key with Pending 0 is an earlier request that is no longer pending; it is
            ' reused instead of adding a second row with that key.
            dataSet = ext.ScriptObjects.Vault.Table(Transfers.TABLE).GetValues( _
                                        {Transfers.colDocumentID, Transfers.colWorkPackageID, Transfers.colTargetShare, _
                                          Transfers.colPending, Transfers.colOnSchedule, _
                                          Transfers.colTransferOwnership, Transfers.colEnlist}, _
                                      {DocID, cWP, TargetShare, 0, _
                                       IIf(OnSchedule, -1, 0), _
                                       IIf(TransferOwnership, -1, 0), _
                                       IIf(Enlistment, -1, 0)}, _
                                       {Transfers.colDocumentID, Transfers.colTargetShare, Transfers.colPending, _
                                       Transfers.colOnSchedule, Transfers.colTransferOwnership, Transfers.colEnlist})

            If IsArray(dataSet) And dataSet.Length > 0 Then

                ' Requeuing sets Pending to -1, clears BriefcasePath, resets TransferDate and
                ' Success, and refreshes notification, options and ActionDate; the key columns
                ' stay unchanged.
                ext.ScriptObjects.Vault.Table(Transfers.TABLE).UpdateValues( _
                                            {Transfers.colDocumentID, Transfers.colWorkPackageID, Transfers.colTargetShare, _
                                             Transfers.colPending, Transfers.colOnSchedule, _
                                            Transfers.colTransferOwnership, Transfers.colEnlist}, _
                                         {DocID, cWP, TargetShare, 0, _
                                          IIf(OnSchedule, -1, 0), _
                                          IIf(TransferOwnership, -1, 0), _
                                          IIf(Enlistment, -1, 0)}, _
                                          {Transfers.colPending, "BriefcasePath", "TransferDate", _
                                         "Success", "NotificationEMail", "NotificationMessage", _
                                          "Options", "ActionDate"}, _
                                        {-1, _
                                        BriefcasePath, _
                                        TransferDate, _
                                        Success, _
                                        EMailAddress, EMailText, strOptions, ServerTime})
            Else
                ' check same transfer with Transfer Ownership th and with pending first
                If TransferOwnership Then
                    ' Looks for a pending ownership transfer of the same document under any key;
                    ' since the identical pending request already exited above, a hit here differs
                    ' in share, work package or one of the flags.
                    dataSet = ext.ScriptObjects.Vault.Table(Transfers.TABLE).GetValues( _
                            {Transfers.colDocumentID, Transfers.colPending, Transfers.colTransferOwnership}, _
                            {DocID, -1, -1}, _
                            {Transfers.colTargetShare})


                    ' Clearing bDoThisInsert means a conflicting pending ownership transfer always
                    ' ends the call without a new row.
                    If IsArray(dataSet) And dataSet.Length > 0 Then
                        'There is a pending transfer ownership to a different share area , must ask for deleting it.
                        bDoThisInsert = False
                        ' dataSet(0, 0) is the TargetShare of the first conflicting row and is
                        ' shown in the question. A Yes deletes every pending ownership transfer of
                        ' the document, yet nothing is inserted now, so the request has to be made
                        ' again.
                        If MsgBox(String.Format(My.Resources.ALLALIOCollaborationStatusResources.The_document_is_already_scheduled, dataSet(0, 0)), MsgBoxStyle.YesNo) = MsgBoxResult.Yes Then
                            ext.ScriptObjects.Vault.Table(Transfers.TABLE).DeleteValues({Transfers.colDocumentID, Transfers.colPending, Transfers.colTransferOwnership}, _
                                                                          {DocID, -1, -1})
                        End If
                        ' User has said not to continue.
                    End If
                End If

                If bDoThisInsert Then
                    Dim cols As String() = {Transfers.colDocumentID, Transfers.colWorkPackageID, Transfers.colTargetShare, _
                        "BriefcasePath", _
                        Transfers.colPending, Transfers.colOnSchedule, _
                        "TransferDate", "Success", _
                        Transfers.colTransferOwnership, Transfers.colEnlist, "DocName", "NotificationEMail", "NotificationMessage", "Options", "ActionDate"}
                    ' Values line up with cols by position, 15 each; bIsPending is always True
                    ' here and DocName is taken from the host's current document.
                    Dim argumentvalues As Object() = {DocID, cWP, TargetShare, _
                                                      BriefcasePath, _
                                                      bIsPending, OnSchedule, _
                                                      TransferDate, Success, _
                                                      TransferOwnership, _
                                                      Enlistment, _
                                                      ext.ScriptObjects.Document.FileName, EMailAddress, EMailText, strOptions, ServerTime}

                    Call ext.ScriptObjects.Vault.Table(Transfers.TABLE).AddValues(cols, argumentvalues)
                End If
            End If


        Catch argEx As ArgumentException
            ' Same exception mapping as in InitTransferToDoPerson.
            Throw New ALLALIOTableNotDefinedException(Transfers.TABLE)
        Catch argUAEx As UnauthorizedAccessException
            Throw New ALLALIOTableAccessDeniedException(Transfers.TABLE)
        End Try

    End Sub

    ''' <summary>
    ''' Queues a transfer like AddRecordToCreateBriefcase but without asking the user: pending
    ''' ownership transfers of the same document under another key are deleted silently before the
    ''' new row is added. It also writes NextToDoPerson, NextManager and Comment when a next to-do
    ''' person is given, and uses the repository server time as ActionDate. Options must not be
    ''' Nothing, since Contains is called on it and a NullReferenceException is not among the caught
    ''' types. Every path that completes returns an empty string.
    ''' </summary>
    Public Function InitiateTransfer(ext As Meridian.Extensions.IBCExtensionHost, _
                            ByVal DocID As String, ByVal TargetShare As String, ByVal TransferOwnership As Boolean, _
                            ByVal OnSchedule As Boolean, ByVal Enlistment As Boolean, _
                            ByVal EMailAddress As String, ByVal EMailText As String, _
                            ByVal FileName As String, _
                            Optional ByVal Options As String = "", _
                            Optional ByVal NextToDoPerson As String = "", _
                            Optional ByVal NextManager As String = "", _
                            Optional ByVal Comment As String = "")


        Try
            Dim BriefcasePath As String = ""
            Dim bIsPending As Boolean = True
            Dim TransferDate As Date = Date.FromOADate(0)
            Dim Success As Boolean = False

            ' A CRITICALUPD option stamps TransferDate with the repository server time; otherwise
            ' it keeps the OLE Automation zero date. The test is a case-sensitive substring match,
            ' so an options string that merely contains CRITICALUPD among other text also triggers
            ' it.
            If Options.Contains("CRITICALUPD") Then
                TransferDate = ext.Repository.ServerTime
            End If
            ' All ALLALIOLastTransferDate rows of the document are removed before any Transfers check.
            ' This happens even when the request turns out to be queued already.
            ext.ScriptObjects.Vault.Table("ALLALIOLastTransferDate").DeleteValues("DocumentID", DocID)

            Dim cWP As String = String.Empty
            If Not (ext.Repository.CurrentWorkPackage Is Nothing) Then
                cWP = ext.Repository.CurrentWorkPackage.Name
            End If


            Dim tbl As Meridian.Scripting.BCSTable = ext.ScriptObjects.Vault.Table(Transfers.TABLE)
            ' The GetValues result is cast to a two-dimensional array whose Length counts all
            ' cells, so it is zero only when no row matches. With Pending -1 a hit means the
            ' identical request is already queued and nothing is written.
            Dim values(,) As Object = CType(tbl.GetValues( _
                                    {Transfers.colDocumentID, Transfers.colWorkPackageID, Transfers.colTargetShare, _
                                    Transfers.colPending, Transfers.colOnSchedule, _
                                    Transfers.colTransferOwnership, Transfers.colEnlist}, _
                                    {DocID, cWP, TargetShare, -1, _
                                    IIf(OnSchedule, -1, 0), _
                                    IIf(TransferOwnership, -1, 0), _
                                    IIf(Enlistment, -1, 0)}, _
                                    {Transfers.colDocumentID, Transfers.colTargetShare, Transfers.colPending, _
                                    Transfers.colOnSchedule, Transfers.colTransferOwnership, Transfers.colEnlist}), Object(,))

            Dim doThisInsert As Boolean = True
            ' One server-time reading is reused as ActionDate for whichever update or insert
            ' follows.
            Dim CurrentDate As Date = ext.Repository.ServerTime
            If values.Length > 0 Then
                doThisInsert = False

            Else
                ' An earlier, no longer pending row with the same key is reused: Pending is set
                ' back to -1 and the request fields are overwritten.
                If CType(tbl.GetValues( _
                                     {Transfers.colDocumentID, Transfers.colWorkPackageID, Transfers.colTargetShare, _
                                       Transfers.colPending, Transfers.colOnSchedule, _
                                       Transfers.colTransferOwnership, Transfers.colEnlist}, _
                                   {DocID, cWP, TargetShare, 0, _
                                    IIf(OnSchedule, -1, 0), _
                                    IIf(TransferOwnership, -1, 0), _
                                    IIf(Enlistment, -1, 0)}, _
                                    {Transfers.colDocumentID, Transfers.colTargetShare, Transfers.colPending, _
                                    Transfers.colOnSchedule, Transfers.colTransferOwnership, Transfers.colEnlist}), Object(,)).Length > 0 Then
                    ' With a next to-do person the update also writes NextToDoPerson, NextManager
                    ' and Comment; without one, those columns keep their earlier values.
                    If (Len(NextToDoPerson) > 0) Then
                        tbl.UpdateValues( _
                                        {Transfers.colDocumentID, Transfers.colWorkPackageID, Transfers.colTargetShare, _
                                         Transfers.colPending, Transfers.colOnSchedule, _
                                        Transfers.colTransferOwnership, Transfers.colEnlist}, _
                                     {DocID, cWP, TargetShare, 0, _
                                      IIf(OnSchedule, -1, 0), _
                                      IIf(TransferOwnership, -1, 0), _
                                      IIf(Enlistment, -1, 0)}, _
                                      {Transfers.colPending, "BriefcasePath", "TransferDate", _
                                     "Success", "NotificationEMail", "NotificationMessage", _
                                     "Options", "NextToDoPerson", "NextManager", "Comment", "ActionDate"}, _
                                    {-1, _
                                    BriefcasePath, _
                                    TransferDate, _
                                    Success, _
                                    EMailAddress, EMailText, Options, NextToDoPerson, NextManager, Comment, CurrentDate})
                    Else
                        tbl.UpdateValues( _
                                        {Transfers.colDocumentID, Transfers.colWorkPackageID, Transfers.colTargetShare, _
                                         Transfers.colPending, Transfers.colOnSchedule, _
                                        Transfers.colTransferOwnership, Transfers.colEnlist}, _
                                     {DocID, cWP, TargetShare, 0, _
                                      IIf(OnSchedule, -1, 0), _
                                      IIf(TransferOwnership, -1, 0), _
                                      IIf(Enlistment, -1, 0)}, _
                                      {Transfers.colPending, "BriefcasePath", "TransferDate", _
                                     "Success", "NotificationEMail", "NotificationMessage", _
                                     "Options", "ActionDate"}, _
                                    {-1, _
                                    BriefcasePath, _
                                    TransferDate, _
                                    Success, _
                                    EMailAddress, EMailText, Options, CurrentDate})

                    End If

                    ' The requeued row takes the place of an insert.
                    doThisInsert = False
                Else
                    ' No row with this key exists. For an ownership request, pending ownership
                    ' transfers of the document under any key are deleted without asking;
                    ' doThisInsert is already True, so the new row is inserted whether or not
                    ' anything was deleted.
                    If TransferOwnership Then
                        ' The selected column is passed as a single name rather than an array;
                        ' only the number of returned cells is used.
                        If CType(tbl.GetValues( _
                                             {Transfers.colDocumentID, Transfers.colPending, Transfers.colTransferOwnership}, _
                                             {DocID, -1, -1}, Transfers.colTargetShare), Object(,)).Length > 0 Then
                            tbl.DeleteValues({Transfers.colDocumentID, Transfers.colPending, Transfers.colTransferOwnership}, _
                                                                                     {DocID, -1, -1})
                            doThisInsert = True
                        End If
                    End If


                End If
            End If

            ' True here only when no row with this key existed, pending or not.
            If doThisInsert Then
                Dim cols As Object
                Dim argumentvalues As Object

                ' if there is type "T" to be executed for nextTodopErson make here local insert
                If (Len(NextToDoPerson) > 0) Then
                    ' Column and value arrays must stay aligned by position: 18 entries each with
                    ' a next to-do person, 15 without, the extra three sitting just before
                    ' ActionDate.
                    cols = {Transfers.colDocumentID, Transfers.colWorkPackageID, Transfers.colTargetShare, _
                         "BriefcasePath", _
                         Transfers.colPending, Transfers.colOnSchedule, _
                         "TransferDate", "Success", _
                         Transfers.colTransferOwnership, Transfers.colEnlist, "DocName", "NotificationEMail", "NotificationMessage", "Options", _
                          "NextToDoPerson", "NextManager", "Comment", "ActionDate"}
                    ' DocName comes from the FileName parameter here, unlike
                    ' AddRecordToCreateBriefcase, which reads it from the host's current document.
                    argumentvalues = {DocID, cWP, TargetShare, _
                                                    BriefcasePath, _
                                              bIsPending, OnSchedule, _
                                              TransferDate, Success, _
                                              TransferOwnership, _
                                              Enlistment, _
                                              FileName, EMailAddress, EMailText, Options, NextToDoPerson, NextManager, Comment, CurrentDate}
                Else
                    cols = {Transfers.colDocumentID, Transfers.colWorkPackageID, Transfers.colTargetShare, _
                         "BriefcasePath", _
                         Transfers.colPending, Transfers.colOnSchedule, _
                         "TransferDate", "Success", _
                         Transfers.colTransferOwnership, Transfers.colEnlist, "DocName", "NotificationEMail", "NotificationMessage", "Options", _
                         "ActionDate"}
                    argumentvalues = {DocID, cWP, TargetShare, _
                                                    BriefcasePath, _
                                              bIsPending, OnSchedule, _
                                              TransferDate, Success, _
                                              TransferOwnership, _
                                              Enlistment, _
                                              FileName, EMailAddress, EMailText, Options, CurrentDate}
                End If

                tbl.AddValues(cols, argumentvalues)
            End If

        Catch argEx As ArgumentException
            Throw New ALLALIOTableNotDefinedException(Transfers.TABLE)
        Catch argUAEx As UnauthorizedAccessException
            Throw New ALLALIOTableAccessDeniedException(Transfers.TABLE)
        End Try

        Return "" ' this is potentially the message to the user

    End Function


    ''' <summary>
    ''' Deletes every Transfers row of the document, for all shares and whether pending or not.
    ''' Unlike the routines above, table errors here are not converted to ALLALIO exceptions.
    ''' </summary>
    Public Sub CleanTableTransfers(ext As Meridian.Extensions.IBCExtensionHost, ByVal ID As String)
        ext.ScriptObjects.Vault.Table(Transfers.TABLE).DeleteValues(Transfers.colDocumentID, New Object() {ID})

    End Sub

End Module
