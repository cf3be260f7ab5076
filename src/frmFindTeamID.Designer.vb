<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class frmFindTeamID
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFindTeamID))
        Me.lstTeams = New System.Windows.Forms.ListBox()
        Me.btnSearch = New System.Windows.Forms.Button()
        Me.lblSportID = New System.Windows.Forms.Label()
        Me.txtSportID = New System.Windows.Forms.TextBox()
        Me.btnUseSelected = New System.Windows.Forms.Button()
        Me.SuspendLayout()
        '
        'lstTeams
        '
        Me.lstTeams.BackColor = System.Drawing.Color.Black
        Me.lstTeams.ForeColor = System.Drawing.Color.White
        Me.lstTeams.FormattingEnabled = True
        Me.lstTeams.ItemHeight = 14
        Me.lstTeams.Location = New System.Drawing.Point(2, 39)
        Me.lstTeams.Name = "lstTeams"
        Me.lstTeams.Size = New System.Drawing.Size(288, 242)
        Me.lstTeams.TabIndex = 0
        '
        'btnSearch
        '
        Me.btnSearch.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnSearch.Location = New System.Drawing.Point(215, 9)
        Me.btnSearch.Name = "btnSearch"
        Me.btnSearch.Size = New System.Drawing.Size(75, 25)
        Me.btnSearch.TabIndex = 1
        Me.btnSearch.Text = "Search..."
        Me.btnSearch.UseVisualStyleBackColor = True
        '
        'lblSportID
        '
        Me.lblSportID.AutoSize = True
        Me.lblSportID.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.lblSportID.Location = New System.Drawing.Point(64, 14)
        Me.lblSportID.Name = "lblSportID"
        Me.lblSportID.Size = New System.Drawing.Size(101, 14)
        Me.lblSportID.TabIndex = 4
        Me.lblSportID.Text = "League ID (1,11,12)"
        '
        'txtSportID
        '
        Me.txtSportID.BackColor = System.Drawing.Color.Black
        Me.txtSportID.ForeColor = System.Drawing.Color.White
        Me.txtSportID.Location = New System.Drawing.Point(2, 11)
        Me.txtSportID.Name = "txtSportID"
        Me.txtSportID.Size = New System.Drawing.Size(56, 20)
        Me.txtSportID.TabIndex = 3
        Me.txtSportID.Text = "12"
        '
        'btnUseSelected
        '
        Me.btnUseSelected.Enabled = False
        Me.btnUseSelected.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnUseSelected.Location = New System.Drawing.Point(102, 292)
        Me.btnUseSelected.Name = "btnUseSelected"
        Me.btnUseSelected.Size = New System.Drawing.Size(95, 23)
        Me.btnUseSelected.TabIndex = 5
        Me.btnUseSelected.Text = "Use Selected"
        Me.btnUseSelected.UseVisualStyleBackColor = True
        '
        'frmFindTeamID
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(292, 327)
        Me.Controls.Add(Me.btnUseSelected)
        Me.Controls.Add(Me.lblSportID)
        Me.Controls.Add(Me.txtSportID)
        Me.Controls.Add(Me.btnSearch)
        Me.Controls.Add(Me.lstTeams)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmFindTeamID"
        Me.Text = "Find Team ID"
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lstTeams As System.Windows.Forms.ListBox
    Friend WithEvents btnSearch As System.Windows.Forms.Button
    Friend WithEvents lblSportID As System.Windows.Forms.Label
    Friend WithEvents txtSportID As System.Windows.Forms.TextBox
    Friend WithEvents btnUseSelected As System.Windows.Forms.Button
End Class
