' Records briefcase include and import events in the repository audit trail. The constructor asks
' once whether auditing is enabled for the repository's data store and caches the answer. When
' auditing is off, AuditWrite does nothing; otherwise it writes one record per call.
Imports FenveTor.InnoCielo.Meridian.Extensions
Imports FenveTor.InnoCielo.Meridian.Server
Imports FenveTor.InnoCielo.Meridian.Scripting
''' <summary>
''' Audit Trials 
''' </summary>
Public Class AuditTrials
    Dim _IsAuditEnabled As Boolean = False

    Public Class Action
        Public Const [Include] As String = "ALLALIO Include to Briefcase"
        Public Const [Import] As String = "ALLALIO Import from Briefcase"
    End Class

    Public Sub New(ByVal ext As IBCExtensionHost)
        If ext.Repository.AMServer.EnableAudit(ext.Repository.DataStoreName) Then
            _IsAuditEnabled = True
        End If
    End Sub

    ''' <summary>
    ''' Write an audit register
    ''' </summary>
    Public Sub AuditWrite(ByVal ext As IBCExtensionHost, ByVal Action As String, ByVal doc As BCSDocument, ByVal Enlistment As Boolean, ByVal TransferOwnership As Boolean, ByVal sharename As String)
        ' The Enlistment flag chooses "Enlistment" or "Update" for the second field, and
        ' TransferOwnership chooses "Transfer Owner" or an empty string for the third. The audit
        ' trail object is disposed after its single record.
        If _IsAuditEnabled Then
            Using audittrail = ext.Repository.AuditTrail
                audittrail.WriteRecord(Action _
                                , If(Enlistment, "Enlistment", "Update") _
                                , If(TransferOwnership, "Transfer Owner", "") _
                                , sharename _
                                , doc.ID _
                                , doc.FileName _
                                , doc.Path _
                                , doc.Revision)
            End Using
        End If
    End Sub


End Class
