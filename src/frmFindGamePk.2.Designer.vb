<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmFindGamePk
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

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmFindGamePk))
        Me.lstGames = New System.Windows.Forms.ListBox()
        Me.btnSelectGame = New System.Windows.Forms.Button()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.SuspendLayout()
        '
        'lstGames
        '
        Me.lstGames.BackColor = System.Drawing.Color.Black
        Me.lstGames.ForeColor = System.Drawing.Color.White
        Me.lstGames.FormattingEnabled = True
        Me.lstGames.ItemHeight = 14
        Me.lstGames.Location = New System.Drawing.Point(2, 3)
        Me.lstGames.Name = "lstGames"
        Me.lstGames.Size = New System.Drawing.Size(491, 242)
        Me.lstGames.TabIndex = 0
        '
        'btnSelectGame
        '
        Me.btnSelectGame.Enabled = False
        Me.btnSelectGame.ForeColor = System.Drawing.Color.FromArgb(CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer), CType(CType(224, Byte), Integer))
        Me.btnSelectGame.Location = New System.Drawing.Point(188, 259)
        Me.btnSelectGame.Name = "btnSelectGame"
        Me.btnSelectGame.Size = New System.Drawing.Size(120, 23)
        Me.btnSelectGame.TabIndex = 1
        Me.btnSelectGame.Text = "Select Game"
        Me.btnSelectGame.UseVisualStyleBackColor = True
        '
        'Timer1
        '
        Me.Timer1.Interval = 1000
        '
        'frmFindGamePk
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 14.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer), CType(CType(64, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(497, 294)
        Me.Controls.Add(Me.btnSelectGame)
        Me.Controls.Add(Me.lstGames)
        Me.Font = New System.Drawing.Font("Arial", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmFindGamePk"
        Me.Text = "Find Game"
        Me.ResumeLayout(False)

    End Sub
End Class
