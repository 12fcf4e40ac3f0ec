<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class SignatureCaptureView
    Inherits TALMEBEX.Infrastructure.Layout.BaseClass_Simple_Popup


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
        Me.components = New System.ComponentModel.Container()
        Me.lblPrompt = New System.Windows.Forms.Label()
        Me.lblSignature = New System.Windows.Forms.Label()
        Me.lblReason = New System.Windows.Forms.Label()
        Me.lblPersonType = New System.Windows.Forms.Label()
        Me.lblProofOfIdentity = New System.Windows.Forms.Label()
        Me.picSignature = New System.Windows.Forms.PictureBox()
        Me.btnRepeatCapture = New System.Windows.Forms.Button()
        Me.btnClose = New System.Windows.Forms.Button()
        Me.chkNoSignature = New System.Windows.Forms.CheckBox()
        Me.hpHelp = New System.Windows.Forms.HelpProvider()
        Me.sigPlusTimer = New System.Windows.Forms.Timer(Me.components)
        Me.tpzSigPlusNet = New Topaz.SigPlusNET()
        Me.btnCancel = New System.Windows.Forms.Button()
        Me.cboProofOfIdentity = New TALMEBEX.Infrastructure.Control.WICComboBox()
        Me.cboPersonType = New TALMEBEX.Infrastructure.Control.WICComboBox()
        Me.cboReason = New TALMEBEX.Infrastructure.Control.WICComboBox()
        Me.extWICExtender = New TALMEBEX.Infrastructure.Control.WICExtender(Me.components)
        CType(Me.picSignature, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'lblModifiedUser
        '
        Me.lblModifiedUser.Location = New System.Drawing.Point(10, 374)
        Me.extWICExtender.SetNeverResize(Me.lblModifiedUser, False)
        Me.extWICExtender.SetRequired(Me.lblModifiedUser, False)
        Me.lblModifiedUser.UseMnemonic = False
        '
        'lblModifiedDate
        '
        Me.lblModifiedDate.Location = New System.Drawing.Point(495, 374)
        Me.extWICExtender.SetNeverResize(Me.lblModifiedDate, False)
        Me.extWICExtender.SetRequired(Me.lblModifiedDate, False)
        Me.lblModifiedDate.UseMnemonic = False
        '
        'lblPrompt
        '
        Me.lblPrompt.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPrompt.Location = New System.Drawing.Point(12, 9)
        Me.lblPrompt.Name = "lblPrompt"
        Me.extWICExtender.SetNeverResize(Me.lblPrompt, False)
        Me.extWICExtender.SetRequired(Me.lblPrompt, False)
        Me.lblPrompt.Size = New System.Drawing.Size(580, 121)
        Me.lblPrompt.TabIndex = 0
        Me.lblPrompt.Text = "t"
        Me.lblPrompt.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.lblPrompt.UseMnemonic = False
        '
        'lblSignature
        '
        Me.lblSignature.AutoSize = True
        Me.lblSignature.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblSignature.Location = New System.Drawing.Point(91, 141)
        Me.lblSignature.Name = "lblSignature"
        Me.extWICExtender.SetNeverResize(Me.lblSignature, False)
        Me.extWICExtender.SetRequired(Me.lblSignature, False)
        Me.lblSignature.Size = New System.Drawing.Size(53, 13)
        Me.lblSignature.TabIndex = 1
        Me.lblSignature.Text = "Signature"
        Me.lblSignature.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblSignature.UseMnemonic = False
        '
        'lblReason
        '
        Me.lblReason.Location = New System.Drawing.Point(204, 310)
        Me.lblReason.Name = "lblReason"
        Me.extWICExtender.SetNeverResize(Me.lblReason, False)
        Me.extWICExtender.SetRequired(Me.lblReason, False)
        Me.lblReason.Size = New System.Drawing.Size(66, 13)
        Me.lblReason.TabIndex = 7
        Me.lblReason.Text = "Reason"
        Me.lblReason.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblReason.UseMnemonic = False
        '
        'lblPersonType
        '
        Me.lblPersonType.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblPersonType.Location = New System.Drawing.Point(76, 254)
        Me.lblPersonType.Name = "lblPersonType"
        Me.extWICExtender.SetNeverResize(Me.lblPersonType, False)
        Me.extWICExtender.SetRequired(Me.lblPersonType, False)
        Me.lblPersonType.Size = New System.Drawing.Size(77, 13)
        Me.lblPersonType.TabIndex = 2
        Me.lblPersonType.Text = "Person Type"
        Me.lblPersonType.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblPersonType.UseMnemonic = False
        '
        'lblProofOfIdentity
        '
        Me.lblProofOfIdentity.ForeColor = System.Drawing.SystemColors.ControlText
        Me.lblProofOfIdentity.Location = New System.Drawing.Point(36, 281)
        Me.lblProofOfIdentity.Name = "lblProofOfIdentity"
        Me.extWICExtender.SetNeverResize(Me.lblProofOfIdentity, False)
        Me.extWICExtender.SetRequired(Me.lblProofOfIdentity, False)
        Me.lblProofOfIdentity.Size = New System.Drawing.Size(117, 13)
        Me.lblProofOfIdentity.TabIndex = 4
        Me.lblProofOfIdentity.Text = "Proof Of Identity"
        Me.lblProofOfIdentity.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.lblProofOfIdentity.UseMnemonic = False
        '
        'picSignature
        '
        Me.picSignature.Location = New System.Drawing.Point(156, 141)
        Me.picSignature.Name = "picSignature"
        Me.picSignature.Size = New System.Drawing.Size(304, 100)
        Me.picSignature.TabIndex = 9
        Me.picSignature.TabStop = False
        Me.picSignature.Visible = False
        '
        'btnRepeatCapture
        '
        Me.btnRepeatCapture.Location = New System.Drawing.Point(101, 345)
        Me.btnRepeatCapture.Name = "btnRepeatCapture"
        Me.btnRepeatCapture.Size = New System.Drawing.Size(111, 23)
        Me.btnRepeatCapture.TabIndex = 9
        Me.btnRepeatCapture.Text = "Repeat Capt&ure"
        Me.btnRepeatCapture.UseVisualStyleBackColor = True
        '
        'btnClose
        '
        Me.btnClose.Location = New System.Drawing.Point(397, 345)
        Me.btnClose.Name = "btnClose"
        Me.btnClose.Size = New System.Drawing.Size(111, 23)
        Me.btnClose.TabIndex = 10
        Me.btnClose.Text = "&Close"
        Me.btnClose.UseVisualStyleBackColor = True
        '
        'chkNoSignature
        '
        Me.chkNoSignature.AutoSize = True
        Me.chkNoSignature.Location = New System.Drawing.Point(36, 307)
        Me.chkNoSignature.Name = "chkNoSignature"
        Me.chkNoSignature.Size = New System.Drawing.Size(134, 17)
        Me.chkNoSignature.TabIndex = 6
        Me.chkNoSignature.Text = "No Signature Available"
        Me.chkNoSignature.UseVisualStyleBackColor = True
        '
        'hpHelp
        '
        Me.hpHelp.HelpNamespace = "TALMEBEX_Help.chm"
        '
        'tpzSigPlusNet
        '
        Me.tpzSigPlusNet.Location = New System.Drawing.Point(158, 141)
        Me.tpzSigPlusNet.Name = "tpzSigPlusNet"
        Me.tpzSigPlusNet.Size = New System.Drawing.Size(304, 100)
        Me.tpzSigPlusNet.TabIndex = 11
        Me.tpzSigPlusNet.Text = "SigPlusNET1"
        '
        'btnCancel
        '
        Me.btnCancel.Location = New System.Drawing.Point(249, 345)
        Me.btnCancel.Name = "btnCancel"
        Me.btnCancel.Size = New System.Drawing.Size(111, 23)
        Me.btnCancel.TabIndex = 12
        Me.btnCancel.Text = "Ca&ncel"
        Me.btnCancel.UseVisualStyleBackColor = True
        '
        'cboProofOfIdentity
        '
        Me.cboProofOfIdentity.AllowNull = False
        Me.cboProofOfIdentity.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboProofOfIdentity.FormattingEnabled = True
        Me.cboProofOfIdentity.Location = New System.Drawing.Point(159, 278)
        Me.cboProofOfIdentity.MyActiveList = Nothing
        Me.cboProofOfIdentity.MyList = Nothing
        Me.cboProofOfIdentity.Name = "cboProofOfIdentity"
        Me.cboProofOfIdentity.ReadOnly = False
        Me.cboProofOfIdentity.Size = New System.Drawing.Size(304, 21)
        Me.cboProofOfIdentity.TabIndex = 5
        Me.cboProofOfIdentity.Type = TALMEBEX.Infrastructure.Control.AcceptedType.Short
        '
        'cboPersonType
        '
        Me.cboPersonType.AllowNull = False
        Me.cboPersonType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboPersonType.FormattingEnabled = True
        Me.cboPersonType.Location = New System.Drawing.Point(159, 251)
        Me.cboPersonType.MyActiveList = Nothing
        Me.cboPersonType.MyList = Nothing
        Me.cboPersonType.Name = "cboPersonType"
        Me.cboPersonType.ReadOnly = False
        Me.cboPersonType.Size = New System.Drawing.Size(304, 21)
        Me.cboPersonType.TabIndex = 3
        Me.cboPersonType.Type = TALMEBEX.Infrastructure.Control.AcceptedType.Short
        '
        'cboReason
        '
        Me.cboReason.AllowNull = False
        Me.cboReason.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboReason.FormattingEnabled = True
        Me.cboReason.Location = New System.Drawing.Point(273, 305)
        Me.cboReason.MyActiveList = Nothing
        Me.cboReason.MyList = Nothing
        Me.cboReason.Name = "cboReason"
        Me.cboReason.ReadOnly = False
        Me.cboReason.Size = New System.Drawing.Size(189, 21)
        Me.cboReason.TabIndex = 8
        Me.cboReason.Type = TALMEBEX.Infrastructure.Control.AcceptedType.Short
        '
        'SignatureCaptureView
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(604, 421)
        Me.ControlBox = False
        Me.Controls.Add(Me.tpzSigPlusNet)
        Me.Controls.Add(Me.cboProofOfIdentity)
        Me.Controls.Add(Me.lblProofOfIdentity)
        Me.Controls.Add(Me.btnClose)
        Me.Controls.Add(Me.picSignature)
        Me.Controls.Add(Me.cboPersonType)
        Me.Controls.Add(Me.lblPersonType)
        Me.Controls.Add(Me.lblPrompt)
        Me.Controls.Add(Me.chkNoSignature)
        Me.Controls.Add(Me.lblSignature)
        Me.Controls.Add(Me.btnRepeatCapture)
        Me.Controls.Add(Me.cboReason)
        Me.Controls.Add(Me.lblReason)
        Me.Controls.Add(Me.btnCancel)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.hpHelp.SetHelpKeyword(Me, "/Clinic_Services_Panels/Signature_Capture_Display_and_Signature_Capture_to_User_" & _
                "Pop-up_Window.htm")
        Me.hpHelp.SetHelpNavigator(Me, System.Windows.Forms.HelpNavigator.Topic)
        Me.Name = "SignatureCaptureView"
        Me.hpHelp.SetShowHelp(Me, True)
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Signature Capture to User"
        Me.Controls.SetChildIndex(Me.btnCancel, 0)
        Me.Controls.SetChildIndex(Me.lblModifiedDate, 0)
        Me.Controls.SetChildIndex(Me.lblModifiedUser, 0)
        Me.Controls.SetChildIndex(Me.lblReason, 0)
        Me.Controls.SetChildIndex(Me.cboReason, 0)
        Me.Controls.SetChildIndex(Me.btnRepeatCapture, 0)
        Me.Controls.SetChildIndex(Me.lblSignature, 0)
        Me.Controls.SetChildIndex(Me.chkNoSignature, 0)
        Me.Controls.SetChildIndex(Me.lblPrompt, 0)
        Me.Controls.SetChildIndex(Me.lblPersonType, 0)
        Me.Controls.SetChildIndex(Me.cboPersonType, 0)
        Me.Controls.SetChildIndex(Me.picSignature, 0)
        Me.Controls.SetChildIndex(Me.btnClose, 0)
        Me.Controls.SetChildIndex(Me.lblProofOfIdentity, 0)
        Me.Controls.SetChildIndex(Me.cboProofOfIdentity, 0)
        Me.Controls.SetChildIndex(Me.tpzSigPlusNet, 0)
        CType(Me.picSignature, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents lblPrompt As System.Windows.Forms.Label
    Friend WithEvents lblSignature As System.Windows.Forms.Label
    Friend WithEvents extWICExtender As TALMEBEX.Infrastructure.Control.WICExtender
    Friend WithEvents picSignature As System.Windows.Forms.PictureBox
    Friend WithEvents lblReason As System.Windows.Forms.Label
    Friend WithEvents cboReason As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents btnRepeatCapture As System.Windows.Forms.Button
    Friend WithEvents btnClose As System.Windows.Forms.Button
    Friend WithEvents chkNoSignature As System.Windows.Forms.CheckBox
    Friend WithEvents lblPersonType As System.Windows.Forms.Label
    Friend WithEvents cboPersonType As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents hpHelp As System.Windows.Forms.HelpProvider
    Friend WithEvents cboProofOfIdentity As TALMEBEX.Infrastructure.Control.WICComboBox
    Friend WithEvents lblProofOfIdentity As System.Windows.Forms.Label
    Friend WithEvents sigPlusTimer As System.Windows.Forms.Timer
    Friend WithEvents tpzSigPlusNet As Topaz.SigPlusNET
    Friend WithEvents btnCancel As System.Windows.Forms.Button
End Class
