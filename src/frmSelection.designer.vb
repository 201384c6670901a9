<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmSelection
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
        Me.lblInfo = New System.Windows.Forms.Label
        Me.chkVisits = New System.Windows.Forms.CheckBox
        Me.chkSettings = New System.Windows.Forms.CheckBox
        Me.chkFields = New System.Windows.Forms.CheckBox
        Me.chkSearch = New System.Windows.Forms.CheckBox
        Me.SuspendLayout()
        '
        'lblInfo
        '
        Me.lblInfo.AutoSize = True
        Me.lblInfo.Location = New System.Drawing.Point(12, 9)
        Me.lblInfo.Name = "lblInfo"
        Me.lblInfo.Size = New System.Drawing.Size(418, 17)
        Me.lblInfo.TabIndex = 0
        Me.lblInfo.Text = "Velg hvilke data du ønsker å overføre fra gammel database til ny."
        '
        'chkVisits
        '
        Me.chkVisits.AutoSize = True
        Me.chkVisits.Location = New System.Drawing.Point(35, 61)
        Me.chkVisits.Name = "chkVisits"
        Me.chkVisits.Size = New System.Drawing.Size(249, 21)
        Me.chkVisits.TabIndex = 1
        Me.chkVisits.Text = "Besøksdata (inneliste og søkeliste)"
        Me.chkVisits.UseVisualStyleBackColor = True
        '
        'chkSettings
        '
        Me.chkSettings.AutoSize = True
        Me.chkSettings.Location = New System.Drawing.Point(35, 93)
        Me.chkSettings.Name = "chkSettings"
        Me.chkSettings.Size = New System.Drawing.Size(365, 38)
        Me.chkSettings.TabIndex = 2
        Me.chkSettings.Text = "Innstillinger " & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "(Noen av dem må settes i programmet etter opps" & _
            "tart)"
        Me.chkSettings.UseVisualStyleBackColor = True
        '
        'chkFields
        '
        Me.chkFields.AutoSize = True
        Me.chkFields.Location = New System.Drawing.Point(35, 142)
        Me.chkFields.Name = "chkFields"
        Me.chkFields.Size = New System.Drawing.Size(336, 38)
        Me.chkFields.TabIndex = 3
        Me.chkFields.Text = "Feltverdier (Det er kommet noe ny funksjonalitet," & Global.Microsoft.VisualBasic.ChrW(13) & Global.Microsoft.VisualBasic.ChrW(10) & "så det vil være nødvendig å gå gjen" & _
            "nom på nytt)"
        Me.chkFields.UseVisualStyleBackColor = True
        '
        'chkSearch
        '
        Me.chkSearch.AutoSize = True
        Me.chkSearch.Location = New System.Drawing.Point(35, 191)
        Me.chkSearch.Name = "chkSearch"
        Me.chkSearch.Size = New System.Drawing.Size(109, 21)
        Me.chkSearch.TabIndex = 4
        Me.chkSearch.Text = "Lagrede søk"
        Me.chkSearch.UseVisualStyleBackColor = True
        '
        'frmSelection
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(506, 301)
        Me.ControlBox = False
        Me.Controls.Add(Me.chkSearch)
        Me.Controls.Add(Me.chkFields)
        Me.Controls.Add(Me.chkSettings)
        Me.Controls.Add(Me.chkVisits)
        Me.Controls.Add(Me.lblInfo)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None
        Me.Name = "frmSelection"
        Me.Text = "frmSelection"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblInfo As System.Windows.Forms.Label
    Friend WithEvents chkVisits As System.Windows.Forms.CheckBox
    Friend WithEvents chkSettings As System.Windows.Forms.CheckBox
    Friend WithEvents chkFields As System.Windows.Forms.CheckBox
    Friend WithEvents chkSearch As System.Windows.Forms.CheckBox
End Class
