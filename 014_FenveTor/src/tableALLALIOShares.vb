' Reads the ALLALIOShares vault table, where each row describes a collaboration share keyed by its
' share name. getShareDetails loads a whole row into an ALLALIOShare. GetShareParameter reads a
' single column, and IsKronodocShare and IsPortalShare test that column against AllalioShareType
' flags. The remaining lookups list every row or find the hub share. Host table errors are
' translated: ArgumentException becomes ALLALIOTableNotDefinedException and
' UnauthorizedAccessException becomes ALLALIOTableAccessDeniedException. Results are
' two-dimensional arrays indexed as (column, row).
Imports FenveTor.InnoCielo.Meridian.Extensions
Imports FenveTor.InnoCielo.Meridian.Scripting

Public Module tableALLALIOShares

    Public Class AllalioSharesTable
        Public Const TABLE_NAME = "ALLALIOShares"

        Public Const colSHARE = "ShareName"
        Public Const colURL = "RootURL"

        Public Const colTRANSFERADDRESS = "TransferAddress"
        Public Const colTRANSFERCOMPONENT = "TransferComponent"

        Public Const colUSER = "UserName"
        Public Const colPASSWORD = "UserPassword"
        Public Const colVAULT = "VaultName"
        Public Const colISHUB = "IsHub"

        Public Const colSHARETYPE = "Type"


    End Class
    ''' <summary>
    ''' The order here sets the column index used in getShareDetails, for example result(7,0) is
    ''' IsHub and result(8,0) is Type. Reordering or inserting names means updating those indices
    ''' too.
    ''' </summary>
    Private AllColumns As String() = _
        New String() _
              {AllalioSharesTable.colSHARE, _
               AllalioSharesTable.colURL, _
               AllalioSharesTable.colVAULT, _
               AllalioSharesTable.colTRANSFERADDRESS, _
               AllalioSharesTable.colTRANSFERCOMPONENT, _
               AllalioSharesTable.colUSER, _
               AllalioSharesTable.colPASSWORD, _
               AllalioSharesTable.colISHUB, _
               AllalioSharesTable.colSHARETYPE}

    Public Function getShareDetails(ByVal ext As IBCExtensionHost, ByVal ShareName As String) As ALLALIOShare
        Try
            ' Selects the rows whose ShareName equals the argument and returns all listed columns.
            ' Only the first matching row, index 0 in the second dimension, is used.
            Dim result As Object(,) = DirectCast(ext.ScriptObjects.Vault.Table(AllalioSharesTable.TABLE_NAME).GetValues(New String() {AllalioSharesTable.colSHARE}, New Object() {ShareName}, _
                                                                                                                                 AllColumns), Object(,))
            ' An unknown share raises ApplicationException, which neither catch below handles, so
            ' it reaches the caller as is.
            If result.Length = 0 Then Throw New ApplicationException(String.Format(My.Resources.ALLALIOCollaborationStatusResources.Unknown_share_name, ShareName))
            Dim share = New ALLALIOShare
            Dim valshare As AllalioShareType
            ' A null, empty or zero Type counts as Meridian. Any other value is taken as stored flags;
            ' for example, 6 is SharePoint plus Kronodoc.
            If IsDBNull(result(8, 0)) OrElse result(8, 0).ToString.Length.Equals(0) OrElse CInt(result(8, 0)).Equals(0) Then
                valshare = AllalioShareType.Meridian
            Else
                ' The stored integer is converted implicitly to the flags enum, so combined values
                ' such as 3 (Meridian plus SharePoint) are kept whole.
                valshare = CInt(result(8, 0))
            End If
            With share
                .shareName = ShareName
                .webAccessUrl = result(1, 0).ToString
                .vaultName = result(2, 0).ToString
                .transferaAddress = result(3, 0).ToString
                .transferComponent = result(4, 0).ToString
                .user = result(5, 0).ToString
                .password = PlainTextPassword(result(6, 0).ToString)

                ' Any nonzero stored value marks the share as hub.
                .IsHub = CInt(result(7, 0)) <> 0
                .type = valshare
            End With
            Return share
        Catch ex As ArgumentException
            ' Any ArgumentException raised in the Try block is reported as a missing table.
            Throw New ALLALIOTableNotDefinedException(AllalioSharesTable.TABLE_NAME)
        Catch ex As UnauthorizedAccessException
            Throw New ALLALIOTableAccessDeniedException(AllalioSharesTable.TABLE_NAME)
        End Try
    End Function

    ''' <summary>
    ''' Returns the raw value of one column, named by ParamName, for the first row with this share
    ''' name. The value can be DBNull, and callers must handle that.
    ''' </summary>
    Public Function GetShareParameter(ext As IBCExtensionHost, ShareName As String, ParamName As String) As Object
        Try
            Dim result As System.Array = ext.ScriptObjects.Vault.Table(AllalioSharesTable.TABLE_NAME).GetValues(New String() {AllalioSharesTable.colSHARE}, New String() {ShareName}, ParamName)
            If result.Length < 1 Then Throw New ApplicationException(String.Format(My.Resources.ALLALIOCollaborationStatusResources.Unknown_share_name, ShareName))
            ' Only one column is requested, so the value sits at column 0 of row 0.
            Return result(0, 0)
        Catch ex As ArgumentException
            Throw New ALLALIOTableNotDefinedException(AllalioSharesTable.TABLE_NAME)
        Catch ex As UnauthorizedAccessException
            Throw New ALLALIOTableAccessDeniedException(AllalioSharesTable.TABLE_NAME)
        End Try
    End Function

    ''' <summary>
    ''' A null or zero Type is treated as Meridian (1) before the bit test. A stored 6 gives 6 And 4
    ''' = 4, so True, and a stored 2 gives 0, so False. Any exception, including an unknown share or
    ''' a missing table, yields False.
    ''' </summary>
    Public Function IsKronodocShare(ext As IBCExtensionHost, sharename As String) As Boolean
        Try
            Dim result = GetShareParameter(ext, sharename, AllalioSharesTable.colSHARETYPE)
            If IsDBNull(result) OrElse CInt(result).Equals(0) Then result = AllalioShareType.Meridian
            If (result And AllalioShareType.Kronodoc) = AllalioShareType.Kronodoc Then
                Return True
            Else
                Return False
            End If
        Catch ex As Exception
            Return False
        End Try
    End Function

    ''' <summary>
    ''' True when the SharePoint or the Kronodoc bit is set. A stored 3 returns True, while 1 or 8
    ''' (PortalConfigure alone) returns False. Unlike IsKronodocShare, exceptions from the lookup
    ''' propagate.
    ''' </summary>
    Public Function IsPortalShare(ext As IBCExtensionHost, sharename As String) As Boolean
        Dim result = GetShareParameter(ext, sharename, AllalioSharesTable.colSHARETYPE)
        If IsDBNull(result) OrElse CInt(result).Equals(0) Then result = AllalioShareType.Meridian
        If (result And AllalioShareType.SharePoint) = AllalioShareType.SharePoint Or (result And AllalioShareType.Kronodoc) = AllalioShareType.Kronodoc Then
            Return True
        Else
            Return False
        End If
    End Function
    ''' <summary>
    ''' Joins the first column of every row, putting a semicolon after each value including the
    ''' last. Two rows A and B give "A;B;", and an empty table gives "".
    ''' </summary>
    Public Function GetAllKnownCollaboratingVaults(ext As IBCExtensionHost) As String
        Dim result As String = ""
        Try
            Dim vr As System.Array = ext.ScriptObjects.Vault.Table(AllalioSharesTable.TABLE_NAME).GetValues()
            If vr.Length > 0 Then
                Dim i As Integer
                ' Dimension 2 is the row dimension, so this loop visits each row once.
                For i = LBound(vr, 2) To UBound(vr, 2)
                    result = result & vr(0, i) & ";"
                Next
            End If
        Catch ex As ArgumentException
            Throw New ALLALIOTableNotDefinedException(AllalioSharesTable.TABLE_NAME)
        Catch ex As UnauthorizedAccessException
            Throw New ALLALIOTableAccessDeniedException(AllalioSharesTable.TABLE_NAME)
        End Try
        Return result
    End Function

    ''' <summary>
    ''' Returns the trimmed ShareName of the first row whose IsHub matches True, or an empty string
    ''' when none does. If several rows are marked as hub, only the first one returned by the table
    ''' counts.
    ''' </summary>
    Public Function GetHubShare(ext As IBCExtensionHost) As String
        Try
            Dim vr As Object(,) = DirectCast(ext.ScriptObjects.Vault.Table(AllalioSharesTable.TABLE_NAME).GetValues(New String() {AllalioSharesTable.colISHUB}, New Object() {True}, _
                                                                                                                             "ShareName"), Object(,))
            If vr.Length > 0 Then
                Return vr(0, 0).ToString.Trim
            End If
            Return String.Empty
        Catch ex As ArgumentException
            Throw New ALLALIOTableNotDefinedException(AllalioSharesTable.TABLE_NAME)
        Catch ex As UnauthorizedAccessException
            Throw New ALLALIOTableAccessDeniedException(AllalioSharesTable.TABLE_NAME)
        End Try
    End Function

    ''' <summary>
    ''' Same hub lookup, made directly on a BCSVault for callers that have no extension host.
    ''' </summary>
    Public Function GetHubShare(vault As BCSVault) As String
        Try
            Dim vr As Object(,) = DirectCast(vault.Table(AllalioSharesTable.TABLE_NAME).GetValues(New String() {AllalioSharesTable.colISHUB}, New Object() {True}, _
                                                                                                            "ShareName"), Object(,))
            If vr.Length > 0 Then
                Return vr(0, 0).ToString.Trim
            End If
            Return String.Empty
        Catch ex As ArgumentException
            Throw New ALLALIOTableNotDefinedException(AllalioSharesTable.TABLE_NAME)
        Catch ex As UnauthorizedAccessException
            Throw New ALLALIOTableAccessDeniedException(AllalioSharesTable.TABLE_NAME)
        End Try
    End Function

    ''' <summary>
    ''' Plain holder filled by getShareDetails. The two read-only properties alias existing fields
    ''' rather than storing values of their own.
    ''' </summary>
    Public Class ALLALIOShare
        Public shareName As String                  ' Actually the table key...
        Public vaultName As String
        Public webAccessUrl As String
        ''' <summary>
        ''' Reads webAccessUrl, so both names always return the same URL.
        ''' </summary>
        ReadOnly Property remoteAccessUrl As String
            Get
                Return webAccessUrl
            End Get
        End Property
        Public user As String
        Public password As String
        Public transferComponent As String
        Public transferaAddress As String
        Public IsHub As Boolean = False
        ''' <summary>
        ''' Reads vaultName, so the site URL and the vault name are the same stored value.
        ''' </summary>
        ReadOnly Property siteUrl As String
            Get
                Return vaultName
            End Get
        End Property
        ''' <summary>
        ''' Meridian unless getShareDetails sets another value.
        ''' </summary>
        Public type As AllalioShareType = AllalioShareType.Meridian
    End Class
    ''' <summary>
    ''' Values are distinct powers of two so they can be combined. Meridian (1) is the fallback the
    ''' readers substitute for a stored 0 or null.
    ''' </summary>
    <Flags>
    Public Enum AllalioShareType
        Meridian = 1
        SharePoint = 2
        Kronodoc = &H4
        PortalConfigure = &H8
    End Enum

End Module
