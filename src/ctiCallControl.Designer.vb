<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ctiCallControl
    Inherits System.Windows.Forms.UserControl

    'Das Formular überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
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

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ctiCallControl))
        Me.TextPhoneNumber = New System.Windows.Forms.TextBox()
        Me.lbStatus = New System.Windows.Forms.ListBox()
        Me.lbCMS = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.tsmCall = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmSearch = New System.Windows.Forms.ToolStripMenuItem()
        Me.tsmDelete = New System.Windows.Forms.ToolStripMenuItem()
        Me.AxetLine1 = New AxetTT37.AxetLine()
        Me.pbDialHangUp = New System.Windows.Forms.PictureBox()
        Me.lbCMS.SuspendLayout()
        CType(Me.AxetLine1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.pbDialHangUp, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'TextPhoneNumber
        '
        Me.TextPhoneNumber.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.TextPhoneNumber.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TextPhoneNumber.Location = New System.Drawing.Point(0, 0)
        Me.TextPhoneNumber.Name = "TextPhoneNumber"
        Me.TextPhoneNumber.Size = New System.Drawing.Size(143, 20)
        Me.TextPhoneNumber.TabIndex = 7
        Me.TextPhoneNumber.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'lbStatus
        '
        Me.lbStatus.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.lbStatus.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lbStatus.ContextMenuStrip = Me.lbCMS
        Me.lbStatus.DrawMode = System.Windows.Forms.DrawMode.OwnerDrawFixed
        Me.lbStatus.FormattingEnabled = True
        Me.lbStatus.Location = New System.Drawing.Point(0, 21)
        Me.lbStatus.Name = "lbStatus"
        Me.lbStatus.Size = New System.Drawing.Size(143, 15)
        Me.lbStatus.TabIndex = 8
        '
        'lbCMS
        '
        Me.lbCMS.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsmCall, Me.tsmSearch, Me.tsmDelete})
        Me.lbCMS.Name = "lbCMS"
        Me.lbCMS.Size = New System.Drawing.Size(119, 70)
        '
        'tsmCall
        '
        Me.tsmCall.Image = My.Resources.Resources.PhoneGreen32
        Me.tsmCall.Name = "tsmCall"
        Me.tsmCall.Size = New System.Drawing.Size(118, 22)
        Me.tsmCall.Text = "Anrufen"
        '
        'tsmSearch
        '
        Me.tsmSearch.Image = My.Resources.Resources.Search
        Me.tsmSearch.Name = "tsmSearch"
        Me.tsmSearch.Size = New System.Drawing.Size(118, 22)
        Me.tsmSearch.Text = "Suchen"
        '
        'tsmDelete
        '
        Me.tsmDelete.Image = My.Resources.Resources.Delete
        Me.tsmDelete.Name = "tsmDelete"
        Me.tsmDelete.Size = New System.Drawing.Size(118, 22)
        Me.tsmDelete.Text = "Löschen"
        '
        'AxetLine1
        '
        Me.AxetLine1.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.AxetLine1.Location = New System.Drawing.Point(0, 0)
        Me.AxetLine1.Name = "AxetLine1"
        Me.AxetLine1.OcxState = CType(resources.GetObject("AxetLine1.OcxState"), System.Windows.Forms.AxHost.State)
        Me.AxetLine1.Size = New System.Drawing.Size(24, 24)
        Me.AxetLine1.TabIndex = 0
        Me.AxetLine1.Visible = False
        '
        'pbDialHangUp
        '
        Me.pbDialHangUp.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.pbDialHangUp.Image = My.Resources.Resources.PhoneGrey32
        Me.pbDialHangUp.Location = New System.Drawing.Point(144, 0)
        Me.pbDialHangUp.Name = "pbDialHangUp"
        Me.pbDialHangUp.Size = New System.Drawing.Size(32, 32)
        Me.pbDialHangUp.TabIndex = 9
        Me.pbDialHangUp.TabStop = False
        '
        'ctiCallControl
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Transparent
        Me.Controls.Add(Me.pbDialHangUp)
        Me.Controls.Add(Me.lbStatus)
        Me.Controls.Add(Me.TextPhoneNumber)
        Me.Controls.Add(Me.AxetLine1)
        Me.MinimumSize = New System.Drawing.Size(184, 38)
        Me.Name = "ctiCallControl"
        Me.Size = New System.Drawing.Size(201, 38)
        Me.lbCMS.ResumeLayout(False)
        CType(Me.AxetLine1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.pbDialHangUp, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AxetLine1 As AxetTT37.AxetLine
    Friend WithEvents TextPhoneNumber As System.Windows.Forms.TextBox
    Friend WithEvents lbStatus As System.Windows.Forms.ListBox
    Friend WithEvents lbCMS As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents tsmCall As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents tsmDelete As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents pbDialHangUp As System.Windows.Forms.PictureBox
    Friend WithEvents tsmSearch As System.Windows.Forms.ToolStripMenuItem

End Class
