<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelectKronodocWorkspaceFolder
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmSelectKronodocWorkspaceFolder))
        Me.cmbSelectWorkspace = New System.Windows.Forms.ComboBox()
        Me.tvFolders = New System.Windows.Forms.TreeView()
        Me.btnShowFolderStructure = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.lbTreeViewText = New System.Windows.Forms.Label()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.rbOpex = New System.Windows.Forms.RadioButton()
        Me.rbCapex = New System.Windows.Forms.RadioButton()
        Me.SuspendLayout()
        '
        'cmbSelectWorkspace
        '
        resources.ApplyResources(Me.cmbSelectWorkspace, "cmbSelectWorkspace")
        Me.cmbSelectWorkspace.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmbSelectWorkspace.FormattingEnabled = True
        Me.cmbSelectWorkspace.Name = "cmbSelectWorkspace"
        '
        'tvFolders
        '
        resources.ApplyResources(Me.tvFolders, "tvFolders")
        Me.tvFolders.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.tvFolders.Name = "tvFolders"
        '
        'btnShowFolderStructure
        '
        resources.ApplyResources(Me.btnShowFolderStructure, "btnShowFolderStructure")
        Me.btnShowFolderStructure.Name = "btnShowFolderStructure"
        Me.btnShowFolderStructure.UseVisualStyleBackColor = True
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'lbTreeViewText
        '
        resources.ApplyResources(Me.lbTreeViewText, "lbTreeViewText")
        Me.lbTreeViewText.Name = "lbTreeViewText"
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
        'rbOpex
        '
        resources.ApplyResources(Me.rbOpex, "rbOpex")
        Me.rbOpex.Name = "rbOpex"
        Me.rbOpex.TabStop = True
        Me.rbOpex.UseVisualStyleBackColor = True
        '
        'rbCapex
        '
        resources.ApplyResources(Me.rbCapex, "rbCapex")
        Me.rbCapex.Checked = True
        Me.rbCapex.Name = "rbCapex"
        Me.rbCapex.TabStop = True
        Me.rbCapex.UseVisualStyleBackColor = True
        '
        'frmSelectKronodocWorkspaceFolder
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.rbCapex)
        Me.Controls.Add(Me.rbOpex)
        Me.Controls.Add(Me.btnCancel)
        Me.Controls.Add(Me.btnOK)
        Me.Controls.Add(Me.lbTreeViewText)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnShowFolderStructure)
        Me.Controls.Add(Me.tvFolders)
        Me.Controls.Add(Me.cmbSelectWorkspace)
        Me.Name = "frmSelectKronodocWorkspaceFolder"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents cmbSelectWorkspace As System.Windows.Forms.ComboBox
    Friend WithEvents tvFolders As System.Windows.Forms.TreeView
    Friend WithEvents btnShowFolderStructure As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lbTreeViewText As System.Windows.Forms.Label
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents btnCancel As System.Windows.Forms.Button
    Friend WithEvents rbOpex As System.Windows.Forms.RadioButton
    Friend WithEvents rbCapex As System.Windows.Forms.RadioButton
End Class
