<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmOnlineStatus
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
    Friend WithEvents Timer1 As System.Windows.Forms.Timer

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.trvVKK = New System.Windows.Forms.TreeView()
        Me.lblSymbols = New System.Windows.Forms.Label()
        Me.lblPicture = New System.Windows.Forms.Label()
        Me.lblScript = New System.Windows.Forms.Label()
        Me.lblHD = New System.Windows.Forms.Label()
        Me.lblRAM = New System.Windows.Forms.Label()
        Me.lblDateTime = New System.Windows.Forms.Label()
        Me.lblTCP = New System.Windows.Forms.Label()
        Me.lblWebRemote = New System.Windows.Forms.Label()
        Me.picDateTime = New System.Windows.Forms.PictureBox()
        Me.picRAM = New System.Windows.Forms.PictureBox()
        Me.picHD = New System.Windows.Forms.PictureBox()
        Me.picScript = New System.Windows.Forms.PictureBox()
        Me.picPicture = New System.Windows.Forms.PictureBox()
        Me.picSymbols = New System.Windows.Forms.PictureBox()
        Me.picTCP = New System.Windows.Forms.PictureBox()
        Me.picFB = New System.Windows.Forms.PictureBox()
        Me.lblFB = New System.Windows.Forms.Label()
        Me.picSNMP = New System.Windows.Forms.PictureBox()
        Me.lblSNMP = New System.Windows.Forms.Label()
        Me.picSNMPTrap = New System.Windows.Forms.PictureBox()
        Me.lblSNMPTrap = New System.Windows.Forms.Label()
        Me.picDBConnection = New System.Windows.Forms.PictureBox()
        Me.lblDBConnection = New System.Windows.Forms.Label()
        Me.picWebRemote = New System.Windows.Forms.PictureBox()
        CType(Me.picDateTime, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picRAM, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picHD, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picScript, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picPicture, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSymbols, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picTCP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picFB, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSNMP, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picSNMPTrap, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picDBConnection, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.picWebRemote, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'trvVKK
        '
        Me.trvVKK.Name = "trvVKK"
        '
        'lblSymbols
        '
        Me.lblSymbols.Name = "lblSymbols"
        '
        'lblPicture
        '
        Me.lblPicture.Name = "lblPicture"
        '
        'lblScript
        '
        Me.lblScript.Name = "lblScript"
        '
        'lblHD
        '
        Me.lblHD.Name = "lblHD"
        '
        'lblRAM
        '
        Me.lblRAM.Name = "lblRAM"
        '
        'lblDateTime
        '
        Me.lblDateTime.Name = "lblDateTime"
        '
        'lblTCP
        '
        Me.lblTCP.Name = "lblTCP"
        '
        'lblWebRemote
        '
        Me.lblWebRemote.Name = "lblWebRemote"
        '
        'picDateTime
        '
        Me.picDateTime.Name = "picDateTime"
        Me.picDateTime.TabStop = False
        '
        'picRAM
        '
        Me.picRAM.Name = "picRAM"
        Me.picRAM.TabStop = False
        '
        'picHD
        '
        Me.picHD.Name = "picHD"
        Me.picHD.TabStop = False
        '
        'picScript
        '
        Me.picScript.Name = "picScript"
        Me.picScript.TabStop = False
        '
        'picPicture
        '
        Me.picPicture.Name = "picPicture"
        Me.picPicture.TabStop = False
        '
        'picSymbols
        '
        Me.picSymbols.Name = "picSymbols"
        Me.picSymbols.TabStop = False
        '
        'picTCP
        '
        Me.picTCP.Name = "picTCP"
        Me.picTCP.TabStop = False
        '
        'picFB
        '
        Me.picFB.Name = "picFB"
        Me.picFB.TabStop = False
        '
        'lblFB
        '
        Me.lblFB.Name = "lblFB"
        '
        'picSNMP
        '
        Me.picSNMP.Name = "picSNMP"
        Me.picSNMP.TabStop = False
        '
        'lblSNMP
        '
        Me.lblSNMP.Name = "lblSNMP"
        '
        'picSNMPTrap
        '
        Me.picSNMPTrap.Name = "picSNMPTrap"
        Me.picSNMPTrap.TabStop = False
        '
        'lblSNMPTrap
        '
        Me.lblSNMPTrap.Name = "lblSNMPTrap"
        '
        'picDBConnection
        '
        Me.picDBConnection.Name = "picDBConnection"
        Me.picDBConnection.TabStop = False
        '
        'lblDBConnection
        '
        Me.lblDBConnection.Name = "lblDBConnection"
        '
        'picWebRemote
        '
        Me.picWebRemote.Name = "picWebRemote"
        Me.picWebRemote.TabStop = False
        '
        'frmOnlineStatus
        '
        Me.Controls.Add(Me.trvVKK)
        Me.Controls.Add(Me.lblSymbols)
        Me.Controls.Add(Me.lblPicture)
        Me.Controls.Add(Me.lblScript)
        Me.Controls.Add(Me.lblHD)
        Me.Controls.Add(Me.lblRAM)
        Me.Controls.Add(Me.lblDateTime)
        Me.Controls.Add(Me.lblTCP)
        Me.Controls.Add(Me.lblWebRemote)
        Me.Controls.Add(Me.picDateTime)
        Me.Controls.Add(Me.picRAM)
        Me.Controls.Add(Me.picHD)
        Me.Controls.Add(Me.picScript)
        Me.Controls.Add(Me.picPicture)
        Me.Controls.Add(Me.picSymbols)
        Me.Controls.Add(Me.picTCP)
        Me.Controls.Add(Me.picFB)
        Me.Controls.Add(Me.lblFB)
        Me.Controls.Add(Me.picSNMP)
        Me.Controls.Add(Me.lblSNMP)
        Me.Controls.Add(Me.picSNMPTrap)
        Me.Controls.Add(Me.lblSNMPTrap)
        Me.Controls.Add(Me.picDBConnection)
        Me.Controls.Add(Me.lblDBConnection)
        Me.Controls.Add(Me.picWebRemote)
        Me.Name = "frmOnlineStatus"
        CType(Me.picDateTime, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picRAM, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picHD, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picScript, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picPicture, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSymbols, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picTCP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picFB, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSNMP, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picSNMPTrap, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picDBConnection, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.picWebRemote, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents trvVKK As System.Windows.Forms.TreeView
    Friend WithEvents lblSymbols As System.Windows.Forms.Label
    Friend WithEvents lblPicture As System.Windows.Forms.Label
    Friend WithEvents lblScript As System.Windows.Forms.Label
    Friend WithEvents lblHD As System.Windows.Forms.Label
    Friend WithEvents lblRAM As System.Windows.Forms.Label
    Friend WithEvents lblDateTime As System.Windows.Forms.Label
    Friend WithEvents lblTCP As System.Windows.Forms.Label
    Friend WithEvents lblWebRemote As System.Windows.Forms.Label
    Friend WithEvents picDateTime As System.Windows.Forms.PictureBox
    Friend WithEvents picRAM As System.Windows.Forms.PictureBox
    Friend WithEvents picHD As System.Windows.Forms.PictureBox
    Friend WithEvents picScript As System.Windows.Forms.PictureBox
    Friend WithEvents picPicture As System.Windows.Forms.PictureBox
    Friend WithEvents picSymbols As System.Windows.Forms.PictureBox
    Friend WithEvents picTCP As System.Windows.Forms.PictureBox
    Friend WithEvents picFB As System.Windows.Forms.PictureBox
    Friend WithEvents lblFB As System.Windows.Forms.Label
    Friend WithEvents picSNMP As System.Windows.Forms.PictureBox
    Friend WithEvents lblSNMP As System.Windows.Forms.Label
    Friend WithEvents picSNMPTrap As System.Windows.Forms.PictureBox
    Friend WithEvents lblSNMPTrap As System.Windows.Forms.Label
    Friend WithEvents picDBConnection As System.Windows.Forms.PictureBox
    Friend WithEvents lblDBConnection As System.Windows.Forms.Label
    Friend WithEvents picWebRemote As System.Windows.Forms.PictureBox

End Class
