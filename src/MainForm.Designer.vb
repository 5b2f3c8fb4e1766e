<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MainForm
    Inherits Form

    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.lstDevices = New ListBox()
        Me.cmdRefresh = New Button()
        Me.txtBaud = New TextBox()
        Me.cmdOpen = New Button()
        Me.cmdClose = New Button()
        Me.txtSend = New TextBox()
        Me.cmdSend = New Button()
        Me.txtReceive = New TextBox()
        Me.cmdRead = New Button()
        Me.lblStatus = New Label()
        Me.lstDevices.SetBounds(12, 12, 280, 82)
        Me.cmdRefresh.SetBounds(300, 12, 75, 23)
        Me.cmdRefresh.Text = "Refresh"
        Me.txtBaud.SetBounds(12, 102, 120, 20)
        Me.cmdOpen.SetBounds(140, 100, 75, 23)
        Me.cmdOpen.Text = "Open"
        Me.cmdClose.SetBounds(220, 100, 75, 23)
        Me.cmdClose.Text = "Close"
        Me.txtSend.SetBounds(12, 132, 280, 20)
        Me.cmdSend.SetBounds(300, 130, 75, 23)
        Me.cmdSend.Text = "Send"
        Me.txtReceive.SetBounds(12, 162, 280, 100)
        Me.txtReceive.Multiline = True
        Me.txtReceive.ReadOnly = True
        Me.cmdRead.SetBounds(300, 160, 75, 23)
        Me.cmdRead.Text = "Read"
        Me.lblStatus.SetBounds(12, 270, 363, 40)
        Me.ClientSize = New Size(387, 320)
        Me.Controls.AddRange(New Control() {Me.lstDevices, Me.cmdRefresh, Me.txtBaud, Me.cmdOpen, Me.cmdClose, Me.txtSend, Me.cmdSend, Me.txtReceive, Me.cmdRead, Me.lblStatus})
        Me.Text = "BRIMEREX"
    End Sub

    Friend WithEvents lstDevices As ListBox
    Friend WithEvents cmdRefresh As Button
    Friend WithEvents txtBaud As TextBox
    Friend WithEvents cmdOpen As Button
    Friend WithEvents cmdClose As Button
    Friend WithEvents txtSend As TextBox
    Friend WithEvents cmdSend As Button
    Friend WithEvents txtReceive As TextBox
    Friend WithEvents cmdRead As Button
    Friend WithEvents lblStatus As Label
End Class
