<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmAccessData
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
        Me.lblPath = New System.Windows.Forms.Label
        Me.txtAccessPath = New System.Windows.Forms.TextBox
        Me.btnOpenFile = New System.Windows.Forms.Button
        Me.OpenDBFileDialog = New System.Windows.Forms.OpenFileDialog
        Me.SuspendLayout()
        '
        'lblPath
        '
        Me.lblPath.AutoSize = True
        Me.lblPath.Location = New System.Drawing.Point(12, 74)
        Me.lblPath.Name = "lblPath"
        Me.lblPath.Size = New System.Drawing.Size(336, 34)
        Me.lblPath.TabIndex = 0
        Me.lblPath.Text = "Vennligst finn bane til gammel database." & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(standard er: C:\Programfiler\Nordvik Gjestebok\db.mdb)"
        '
        'txtAccessPath
        '
        Me.txtAccessPath.Location = New System.Drawing.Point(12, 111)
        Me.txtAccessPath.Name = "txtAccessPath"
        Me.txtAccessPath.Size = New System.Drawing.Size(333, 22)
        Me.txtAccessPath.TabIndex = 1
        '
        'btnOpenFile
        '
        Me.btnOpenFile.Image = Global.GuestbookConverter.My.Resources.Resources.openfolderHS
        Me.btnOpenFile.Location = New System.Drawing.Point(351, 109)
        Me.btnOpenFile.Name = "btnOpenFile"
        Me.btnOpenFile.Size = New System.Drawing.Size(36, 26)
        Me.btnOpenFile.TabIndex = 2
        Me.btnOpenFile.UseVisualStyleBackColor = True
        '
        'OpenDBFileDialog
        '
        Me.OpenDBFileDialog.FileName = "db.mdb"
        Me.OpenDBFileDialog.Filter = "Access Database | *.mdb"
        Me.OpenDBFileDialog.Title = "Velg database..."
        '
        'frmAccessData
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(472, 284)
        Me.ControlBox = False
        Me.Controls.Add(Me.btnOpenFile)
        Me.Controls.Add(Me.txtAccessPath)
        Me.Controls.Add(Me.lblPath)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmAccessData"
        Me.Text = "frmAccessData"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblPath As System.Windows.Forms.Label
    Friend WithEvents txtAccessPath As System.Windows.Forms.TextBox
    Friend WithEvents btnOpenFile As System.Windows.Forms.Button
    Friend WithEvents OpenDBFileDialog As System.Windows.Forms.OpenFileDialog
End Class
