<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFolderEnlist
    Inherits System.Windows.Forms.Form

    'Form reemplaza a Dispose para limpiar la lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Requerido por el Diseñador de Windows Forms
    Private components As System.ComponentModel.IContainer

    'NOTA: el Diseñador de Windows Forms necesita el siguiente procedimiento
    'Se puede modificar usando el Diseñador de Windows Forms.  
    'No lo modifique con el editor de código.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFolderEnlist))
        Me.LV_FolderShares = New System.Windows.Forms.ListView
        Me.ALLALIOSite = New System.Windows.Forms.ColumnHeader
        Me.btnOK = New System.Windows.Forms.Button
        Me.btnCancel = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.cbEnlistProjectShares = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'LV_FolderShares
        '
        resources.ApplyResources(Me.LV_FolderShares, "LV_FolderShares")
        Me.LV_FolderShares.CheckBoxes = True
        Me.LV_FolderShares.Columns.AddRange(New System.Windows.Forms.ColumnHeader() {Me.ALLALIOSite})
        Me.LV_FolderShares.HeaderStyle = System.Windows.Forms.ColumnHeaderStyle.Nonclickable
        Me.LV_FolderShares.Name = "LV_FolderShares"
        Me.LV_FolderShares.UseCompatibleStateImageBehavior = False
        Me.LV_FolderShares.View = System.Windows.Forms.View.Details
        '
        'ALLALIOSite
        '
        resources.ApplyResources(Me.ALLALIOSite, "ALLALIOSite")
        '
        'btnOK
        '
        resources.ApplyResources(Me.btnOK, "btnOK")
        Me.btnOK.Name = "btnOK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'btnCancel
        '
        resources.ApplyResources(Me.btnCancel, "btnCancel")
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'cbEnlistProjectShares
        '
        resources.ApplyResources(Me.cbEnlistProjectShares, "cbEnlistProjectShares")
        Me.cbEnlistProjectShares.Name = "cbEnlistProjectShares"
        Me.cbEnlistProjectShares.UseVisualStyleBackColor = True
        '
        'frmFolderEnlist
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.cbEnlistProjectShares)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.LV_FolderShares)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Name = "frmFolderEnlist"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents LV_FolderShares As System.Windows.Forms.ListView
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents ALLALIOSite As System.Windows.Forms.ColumnHeader
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents cbEnlistProjectShares As System.Windows.Forms.CheckBox

End Class
