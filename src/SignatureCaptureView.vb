Imports System.IO
Imports TALMEBEX.Infrastructure.Interface.WICExtensions

<Microsoft.Practices.CompositeUI.SmartParts.SmartPart()> _
Public Class SignatureCaptureView
    Inherits TALMEBEX.Infrastructure.Layout.BaseClass_Simple_Popup
    Implements ISignatureCaptureView

#Region "Instance Variables"
    Private _presenter As SignatureCaptureViewPresenter = Nothing
    Private strSig As String
    Private sigImage As System.Drawing.Image

    Private imgNull As Drawing.Image

    Private _signatureRequest As TALMEBEX.SignatureCaptureController.Interface.BusinessEntities.SignatureRequest
    Private _signatureResponse As TALMEBEX.SignatureCaptureController.Interface.BusinessEntities.SignatureResponse

    Private _UserText As String
    Private _UserTextbeforeformatting As String
    Private _UserTextTruncated As Boolean
    Private _blnHardwareConnected As Boolean = False
    Private _errorText As String
    Private _bitMapFile As Drawing.Bitmap
    Private _workitem As Microsoft.Practices.CompositeUI.WorkItem
    ''' <summary>
    ''' Maximum number of characters sent to the signature pad. It is applied both before and after
    ''' wrapping.
    ''' </summary>
    Private _MaxDisplayLength As Integer = 180

    Private _translator As TALMEBEX.Infrastructure.Interface.Services.IEntityTranslatorService

#End Region

#Region "Initializer"

    <Microsoft.Practices.CompositeUI.ServiceDependency()> _
    Public WriteOnly Property Workitem() As Microsoft.Practices.CompositeUI.WorkItem
        Set(value As Microsoft.Practices.CompositeUI.WorkItem)
            ' Injected by the Composite UI container. GetErrorMessageString needs it to reach the
            ' error message service.
            _workitem = value
        End Set
    End Property

    Public Sub New()
        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.

    End Sub

#End Region

    ' Presenter can be set on view with WireUp Attribute
    <Microsoft.Practices.ObjectBuilder.CreateNew()> _
    Public WriteOnly Property Presenter() As SignatureCaptureViewPresenter
        Set(ByVal value As SignatureCaptureViewPresenter)
            ' The presenter is created by ObjectBuilder and given a reference back to this view.
            _presenter = value
            _presenter.View = Me
        End Set
    End Property

#Region "Properties"
    Public Property SignatureRequest() As TALMEBEX.SignatureCaptureController.Interface.BusinessEntities.SignatureRequest
        Get
            Return _signatureRequest
        End Get
        Set(ByVal value As TALMEBEX.SignatureCaptureController.Interface.BusinessEntities.SignatureRequest)
            _signatureRequest = value
        End Set
    End Property

    Public Property SignatureResponse() As TALMEBEX.SignatureCaptureController.Interface.BusinessEntities.SignatureResponse
        Get
            Return _signatureResponse
        End Get
        Set(ByVal value As TALMEBEX.SignatureCaptureController.Interface.BusinessEntities.SignatureResponse)
            _signatureResponse = value
        End Set
    End Property
#End Region

#Region "Methods"
    Protected Overrides Sub OnLoad(e As System.EventArgs)
        ' The presenter is readied before the base class raises Load.
        _presenter.OnViewReady()
        MyBase.OnLoad(e)
    End Sub

    Protected Overrides Sub OnShown(e As EventArgs)
        ' The Finally block restores the cursor even when an exception is rethrown.
        Try
            'Indicate locking on the sig pad by showing the wait cursor
            _presenter.LockTheMouse()

            MyBase.OnShown(e)

            ' Make sure the form is displayed before we attempt to 
            ' turn on the signature pad. 
            Me.Refresh()
            ' Lets the form paint before the pad calls below block the UI thread.
            Application.DoEvents()

            'Check for error as soon as form is loaded
            If (CheckForErrors(SignatureRequest) And (SignatureRequest.IsEmbeddedControl = False)) Then
                lblBaseStatus.Text = _errorText
                chkNoSignature.Enabled = False
                cboPersonType.Enabled = False
                cboReason.Enabled = False
            Else
                ' For an embedded control, CheckForErrors has already copied the error text into
                ' the pad text and formatted it for the pad. That case comes here, so the pad is
                ' still activated.
                If Me.tpzSigPlusNet IsNot Nothing Then
                    If CheckHardware() Then  ' check hardware connected 
                        ' The required fields are set before the pad is activated, so the status
                        ' bar and Close button reflect the initial state.
                        SetRequiredFields()   'First set the required fields then go activate the tablet and get the data
                        Application.DoEvents()
                        ActivateSignaturePad(_UserText)   ' Enable capture if hardware ok    
                    End If
                End If
            End If

        Catch ex As Exception
            Throw
        Finally
            'Reset the cursor
            _presenter.UnlockTheMouse()
        End Try

    End Sub
    Public Sub BindData() Implements ISignatureCaptureView.BindData
        ' No signees means a sorted list of person type strings. Otherwise the combo lists signees
        ' by Name with Guid Ids, and proof of identity is shown.
        If _signatureRequest.Signees Is Nothing OrElse _signatureRequest.Signees.Count <= 0 Then
            cboPersonType.Type = Infrastructure.Control.AcceptedType.Short
            cboPersonType.Enabled = True
            lblPersonType.Text = "Person Type"
            _signatureRequest.PersonType.Sort()
            cboPersonType.DataSource = _signatureRequest.PersonType
            cboProofOfIdentity.Visible = False
            lblProofOfIdentity.Visible = False
        Else
            lblPersonType.Text = "Signee"
            lblProofOfIdentity.Visible = True
            With cboPersonType
                .Enabled = True
                .Type = Infrastructure.Control.AcceptedType.Guid
                .DisplayMember = "Name"
                .ValueMember = "Id"
                .DataSource = _signatureRequest.Signees
            End With
            With cboProofOfIdentity
                .Visible = True
                ' Stays disabled until SetRequiredFields sees a signee selected.
                .Enabled = False
                .DisplayMember = "LongDc"
                .ValueMember = "AssignedCd"
                .MyActiveList = _presenter.ProofOfIdentityList
                .MyList = _presenter.ProofOfIdentityList
            End With
        End If

        cboReason.Enabled = False

        'Set Qualifier Tpes WicCombo
        With cboReason
            .DisplayMember = "LongDc"
            .ValueMember = "AssignedCd"
            .MyActiveList = _presenter.SignatureReasonList
            .MyList = _presenter.SignatureReasonList
        End With

        'Check for the text which will be displayed on the signature pad
        If _signatureRequest.SignatureType Is Nothing And _signatureRequest.LanguageCd Is Nothing Then
            'prompt text already contained in signature request.
        Else
            _presenter.GetSignaturePadPrompt(_signatureRequest.SignatureType, _signatureRequest.LanguageCd)
            If Not SignatureRequest.Variable Is Nothing Then
                ' DisplayText is used as a format string, with Variable filling its placeholders.
                _signatureRequest.SignaturePadText = String.Format(_presenter.DisplayText, SignatureRequest.Variable)
            Else
                _signatureRequest.SignaturePadText = _presenter.DisplayText
            End If
        End If

        'Show the cancel button only when the request originates from RTS
        If _signatureRequest.SignatureType IsNot Nothing AndAlso _signatureRequest.SignatureType.IsEqual("RTS") Then
            btnCancel.Visible = True
        Else
            btnCancel.Visible = False
        End If

        'Get the text which has to be displayed on the signature pad along with the session data
        Using g As Graphics = lblPrompt.CreateGraphics()
            _UserText = FormattedTextDisplay(_signatureRequest.SignaturePadText, g)
        End Using

        ' The on-screen prompt is limited to 500 characters, the same limit SaveCapturedSignature
        ' applies to the returned text.
        If _signatureRequest.SignaturePadText.Length > 500 Then
            lblPrompt.Text = _signatureRequest.SignaturePadText.Substring(0, 500).Replace("&", "&&")
        Else
            lblPrompt.Text = _signatureRequest.SignaturePadText.Replace("&", "&&")
        End If

        If _UserTextTruncated Then
            MessageBox.Show("The signature pad text plus variable data exceed the maximum available display space on the signature pad.  The text has been truncated to accommodate the limitation.", "Signature Pad Truncation", MessageBoxButtons.OK, MessageBoxIcon.Information)
        End If

        ' In both branches, proof of identity stays disabled until a signee is picked.
        If chkNoSignature.Checked OrElse tpzSigPlusNet Is Nothing Then
            cboPersonType.Enabled = False
            If _signatureRequest.Signees IsNot Nothing AndAlso _signatureRequest.Signees.Count > 0 Then
                cboProofOfIdentity.Enabled = False
            End If
        Else
            cboPersonType.Enabled = True
            If _signatureRequest.Signees IsNot Nothing AndAlso _signatureRequest.Signees.Count > 0 Then
                cboProofOfIdentity.Enabled = False
            End If
        End If

        ' ActivateSignaturePad sends this bitmap to the pad, so it must be set before the pad is
        ' activated.
        _bitMapFile = My.Resources.SignatureImage
    End Sub
    Private Sub SignatureCaptureView_FormClosing(sender As Object, e As System.Windows.Forms.FormClosingEventArgs) Handles Me.FormClosing
        ' Closing is allowed only when CanClose is True: left so by the last validation or
        ' SetRequiredFields, or set by btnClose_Click's error-text path. The pad is cleared before
        ' its control is disposed.
        If _presenter.MyWorkspace.CanClose = True Then
            If Me.tpzSigPlusNet IsNot Nothing Then
                ClearSignaturePad()
                ' GarbageCollect
                tpzSigPlusNet.Dispose()
                ' After this, every pad helper skips the pad because it checks for Nothing.
                tpzSigPlusNet = Nothing
                GC.Collect()
            End If
        Else
            e.Cancel = True
        End If
    End Sub

    Private Sub SignatureCaptureView_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

    End Sub

    Private Sub btnRepeatCapture_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRepeatCapture.Click
        ' Recapture the signature
        sigImage = Nothing
        lblBaseStatus.Text = String.Empty
        chkNoSignature.Enabled = True
        chkNoSignature.Checked = False

        cboReason.Enabled = False
        ' Resetting the selection raises SelectedIndexChanged, which runs SetRequiredFields again.
        cboReason.SelectedIndex = 0
        cboPersonType.Enabled = _blnHardwareConnected
        cboPersonType.SelectedIndex = 0
        If _signatureRequest.Signees IsNot Nothing AndAlso _signatureRequest.Signees.Count > 0 Then
            cboProofOfIdentity.Enabled = False
            cboProofOfIdentity.SelectedIndex = 0
        End If

        'Set the signature to invisible
        picSignature.Image = Nothing
        picSignature.Visible = False
        picSignature.SendToBack()

        ' Repeats the OnShown sequence: the hardware check, then required fields, then pad
        ' activation.
        If CheckHardware() Then
            SetRequiredFields()
            ActivateSignaturePad(_UserText)  ' Enable capture if hardware ok    
        End If

    End Sub

    Private Sub btnClose_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnClose.Click
        If ValidateSignatureCapture(False) = True Then
            SaveCapturedSignature(_blnHardwareConnected)
            If Not tpzSigPlusNet Is Nothing Then
                ClearSignaturePad()
                ' GarbageCollect
                tpzSigPlusNet.Dispose()
                tpzSigPlusNet = Nothing
                GC.Collect()
            End If
            Me.Close()
        Else
            ' When validation fails on a non-embedded request whose status shows the hardware or
            ' no-text error, the form still closes and returns a response without an image. This
            ' way the caller always receives a reply.
            Dim errMsg As String = GetErrorMessageString("Hardware")
            If ((SignatureRequest.IsEmbeddedControl = False) AndAlso (lblBaseStatus.Text = errMsg)) Then
                ' (SignatureRequest.IsEmbeddedControl = False)> possible when umqc
                ' is calling sigcapture via add/mdfy protocol and user selects 
                ' different reason causes protocol to get un-completed.
                ' in that case tablet is there but not "hardware" for umqc so
                ' can not let user to be cut without proper respone
                SaveCapturedSignature(False)
                If Not tpzSigPlusNet Is Nothing Then
                    ClearSignaturePad()
                    ' GarbageCollect
                    tpzSigPlusNet.Dispose()
                    tpzSigPlusNet = Nothing
                    GC.Collect()
                End If
                _presenter.MyWorkspace.CanClose = True
                Me.Close()
            End If
            errMsg = GetErrorMessageString("NoText")
            If ((SignatureRequest.IsEmbeddedControl = False) AndAlso (lblBaseStatus.Text = errMsg)) Then
                SaveCapturedSignature(False)
                If Not tpzSigPlusNet Is Nothing Then
                    ClearSignaturePad()
                    ' GarbageCollect
                    tpzSigPlusNet.Dispose()
                    tpzSigPlusNet = Nothing
                    GC.Collect()
                End If
                _presenter.MyWorkspace.CanClose = True
                Me.Close()
            End If
        End If
    End Sub
    Private Sub btnCancel_Click(sender As System.Object, e As System.EventArgs) Handles btnCancel.Click
        If Not tpzSigPlusNet Is Nothing Then
            ClearSignaturePad()
            ' Forces CanClose so FormClosing lets the form close without validation. This happens
            ' only while the pad control still exists.
            _presenter.MyWorkspace.CanClose = True
            ' GarbageCollect
            tpzSigPlusNet.Dispose()
            tpzSigPlusNet = Nothing
            GC.Collect()
        End If
        Me.Close()
    End Sub
    Private Sub cboPersonType_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboPersonType.SelectedIndexChanged
        SetRequiredFields()
    End Sub

    Private Sub cboProofOfIdentity_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboProofOfIdentity.SelectedIndexChanged
        SetRequiredFields()
    End Sub

    Private Sub cboReason_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboReason.SelectedIndexChanged
        SetRequiredFields()
    End Sub

    Private Sub chkNoSignature_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles chkNoSignature.CheckedChanged
        Try
            'Indicate locking on the sig pad by showing the wait cursor
            _presenter.LockTheMouse()

            SetRequiredFields()
            ' Person type can be edited only with a connected tablet and while No Signature is
            ' unchecked. A reason can be edited only while No Signature is checked.
            cboPersonType.Enabled = _blnHardwareConnected AndAlso Not chkNoSignature.Checked
            cboPersonType.SelectedIndex = 0
            If _signatureRequest.Signees IsNot Nothing AndAlso _signatureRequest.Signees.Count > 0 Then
                cboProofOfIdentity.Enabled = False
                cboProofOfIdentity.SelectedIndex = 0
            End If
            cboReason.Enabled = chkNoSignature.Checked
            cboReason.SelectedIndex = 0
            btnRepeatCapture.Enabled = Not chkNoSignature.Checked

            If (chkNoSignature.Checked = True) Then
                ' Choosing No Signature stops capture on the pad.
                ClearSignaturePad()
            End If
        Catch ex As Exception
            Throw
        Finally
            'Reset the cursor
            _presenter.UnlockTheMouse()
        End Try
    End Sub
    Private Function CheckHardware() As Boolean
        Dim tabletConnected As Boolean

        Try
            tabletConnected = IsTabletConnected()

            ' The hardware error is shown only for non-embedded requests. Embedded callers get
            ' False without a status message.
            If Not tabletConnected AndAlso SignatureRequest.IsEmbeddedControl = False Then
                ' can have hardware in umqc or other place where has tablet 
                ' but the error message is generated based on "IsEmbeddedControl" property
                btnRepeatCapture.Enabled = True
                cboPersonType.Enabled = False
                _errorText = GetErrorMessageString("Hardware")
                lblBaseStatus.Text = _errorText
            End If
            ' SetRequiredFields, the Repeat Capture button and SaveCapturedSignature all read this
            ' flag. If an exception occurs, the flag keeps its old value and the function returns
            ' False.
            _blnHardwareConnected = tabletConnected

        Catch ex As Exception
            ClearSignaturePad()
            DisplayError("Exception")
        End Try
        Return tabletConnected
    End Function

    Public Sub LCDOKButtonClick()
        Try
            chkNoSignature.Enabled = False

            'Get the signature image from sigpluxnet control
            strSig = tpzSigPlusNet.GetSigString()
            tpzSigPlusNet.SetImageFileFormat(3) 'BMP_FILE_FORMAT
            tpzSigPlusNet.SetImagePenWidth(10)
            ' The captured image is 350 by 250 pixels with a pen width of 10.
            tpzSigPlusNet.SetImageXSize(350)
            tpzSigPlusNet.SetImageYSize(250)
            sigImage = tpzSigPlusNet.GetSigImage()
            ' Blocks the UI thread for four seconds before the result is checked.
            System.Threading.Thread.Sleep(4000)
            If sigImage IsNot Nothing Then
                chkNoSignature.Enabled = False
                cboPersonType.Enabled = True
                chkNoSignature.Checked = False
                cboReason.Enabled = False
            Else
                chkNoSignature.Enabled = True
            End If
            ' The pad is cleared whether or not an image was obtained.
            ClearSignaturePad()
            'Initialize the required fields and clear the error message if shown
            SetRequiredFields()

        Catch ex As Exception
            ClearSignaturePad()
            DisplayError("Exception")
        End Try
    End Sub

    Public Sub LCDCancelButtonClick()
        'Clear the signature pad and close the signature popup
        Try

            ClearSignaturePad()

            SetRequiredFields()
            ' Cancelling from the pad closes the form only when No Signature is checked and a
            ' reason is chosen. Otherwise the status shows the cancellation message.
            If ValidateSignatureCapture(True) = True Then
                SaveCapturedSignature(_blnHardwareConnected)
                Me.Close()
            End If
        Catch ex As Exception
            ClearSignaturePad()
            DisplayError("Exception")
        End Try
    End Sub

    Public Sub LCDOtherKeySpotClick()
        Try
            'Ask the user to sign on the signature pad before proceeding further
            Dim fontMessage As Font = New Font("Arial", 16, FontStyle.Regular)
            With tpzSigPlusNet
                .SetTabletState(1) 'SetTabletState(SIGP_PEN)=1

                ' "Please Sign" stays on the pad for 2.5 seconds, then the prompt is redrawn.
                .LCDWriteString(0, 2, 55, 38, fontMessage, "Please Sign")
                .LCDWriteString(0, 2, 30, 63, fontMessage, "Before Continuing...")
                System.Threading.Thread.Sleep(2500)
                .ClearTablet()
                .LCDRefresh(2, 0, 0, 240, 128)
                .SetLCDCaptureMode(2) 'SetLCDCaptureMode(MODE_HOTSPOT)=2
                .SetTabletState(1) 'SetTabletState(SIGP_PEN)=1
                ActivateSignaturePad(_UserText)
            End With

        Catch ex As Exception
            ClearSignaturePad()
            DisplayError("Exception")
        End Try
    End Sub

    Private Function IsTabletConnected() As Boolean
        Dim TabletConn As Boolean = False
        Try
            ' Any exception from the query is treated as "not connected".
            TabletConn = tpzSigPlusNet.TabletConnectQuery
        Catch ex As Exception
            'the tablet is not connected so the 
            'command failed.  Return False.
        End Try
        Return TabletConn
    End Function

    Private Sub ActivateSignaturePad(ByVal displayText As String)

        Try

            Dim fontMessage As Font = New Font("Arial", 8, FontStyle.Regular)
            With tpzSigPlusNet
                .LCDSetTabletMap(0, 240, 128, 200, 300, 1930, 1225)
                .SetTabletXStart(500)
                .SetTabletXStop(2650)
                .SetTabletYStart(400)
                .SetTabletYStop(2100)
                .SetTabletLogicalXSize(2150)
                .SetTabletLogicalYSize(1700)
                .SetTabletState(1) 'SetTabletState(SIGP_PEN)=1
                .SetLCDCaptureMode(2) 'SetLCDCaptureMode(MODE_HOTSPOT)=2
                .LCDSetWindow(0, 0, 1, 1) 'hidden LCDSetWindow command
                .SetSigWindow(1, 0, 0, 1, 1) 'hidden SetSigWindow command    
                .LCDRefresh(0, 0, 0, 240, 128)
                .SetTranslateBitmapEnable(False)

                .ClearTablet()
                .KeyPadClearHotSpotList()
                ' Hotspot 0 covers the "Cancel" label and hotspot 1 covers the "OK" label written
                ' below. tpzSigPlusNet_PenUp treats them as Cancel and OK.
                .KeyPadAddHotSpot(0, 1, 60, 110, 60, 15)
                .KeyPadAddHotSpot(1, 1, 140, 110, 40, 15)

                ' The wrapped prompt from FormattedTextDisplay is drawn at the top of the pad.
                .LCDWriteString(0, 2, 5, 0, fontMessage, displayText)
                .LCDSendGraphic(0, 2, 2, 62, _bitMapFile)

                .LCDWriteString(0, 2, 70, 110, Me.Font, "Cancel")
                .LCDWriteString(0, 2, 150, 110, Me.Font, "OK")

                .LCDRefresh(0, 65, 66, 168, 20)
                ' Ink is captured only inside this box, which the signature window below repeats.
                .LCDSetWindow(59, 60, 168, 50)

                .SetSigWindow(1, 59, 60, 168, 50)
                .SetLCDCaptureMode(2) 'SetLCDCaptureMode(MODE_HOTSPOT)=2
            End With

        Catch ex As Exception
            ClearSignaturePad()
            DisplayError("Exception")
        End Try

    End Sub

    Private Sub tpzSigPlusNet_PenDown(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tpzSigPlusNet.PenDown

    End Sub

    Private Sub tpzSigPlusNet_PenUp(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tpzSigPlusNet.PenUp
        Try
            If Not tpzSigPlusNet Is Nothing Then
                ' Hotspot 0 is Cancel and hotspot 1 is OK, matching ActivateSignaturePad.
                If tpzSigPlusNet.KeyPadQueryHotSpot(0) > 0 Then
                    LCDCancelButtonClick()
                End If

                If tpzSigPlusNet.KeyPadQueryHotSpot(1) > 0 Then
                    sigPlusTimer.Enabled = False
                    'clear the sigwindow
                    tpzSigPlusNet.ClearSigWindow(1)
                    'refresh the LCD hot spot area
                    tpzSigPlusNet.LCDRefresh(1, 145, 110, 35, 15)
                    System.Threading.Thread.Sleep(500)

                    tpzSigPlusNet.LCDRefresh(0, 0, 0, 240, 128)

                    ' OK with no ink on the pad asks the user to sign instead of accepting.
                    If tpzSigPlusNet.NumberOfTabletPoints > 0 Then
                        LCDOKButtonClick()
                        BindPictureBox()
                    Else
                        LCDOtherKeySpotClick()
                    End If
                End If
                tpzSigPlusNet.ClearSigWindow(1)
            End If
        Catch ex As Exception
            ClearSignaturePad()
            DisplayError("Exception")
        End Try
    End Sub

    Public Sub ClearSignaturePad()
        Try
            If Not tpzSigPlusNet Is Nothing Then
                tpzSigPlusNet.SetLCDCaptureMode(1)
                tpzSigPlusNet.SetTabletState(0) 'SetTabletState(SIGP_NORMAL)=0
                tpzSigPlusNet.ClearSigWindow(1)
                tpzSigPlusNet.ClearTablet()
                ' The LCD is refreshed only when the tablet was found connected.
                If _blnHardwareConnected Then  'clear the LCD if the tablet is available
                    tpzSigPlusNet.LCDRefresh(0, 0, 0, 240, 128)
                End If
            End If
        Catch ex As Exception
            DisplayError("Exception")
        End Try
    End Sub

    Public Function ValidateSignatureCapture(ByVal cancelled As Boolean) As Boolean
        'If we found any error, return false else true
        Dim signatureCaptureOK As Boolean = True
        If cancelled Then
            If Not chkNoSignature.Checked Then                     'CCN is not checked 
                'Set Base Status Text
                lblBaseStatus.Text = ReplaceErrorString("CheckBox", "No Signature Available ")
                ' Append the line that it is cancelled
                lblBaseStatus.Text = "Signature Capture was cancelled.  " & lblBaseStatus.Text
                signatureCaptureOK = False
            ElseIf String.IsNullOrEmpty(cboReason.Text) Then   'No reason is checked 
                'Set Base Status Text
                lblBaseStatus.Text = ReplaceErrorString("RequiredField", "Reason ")
                ' Append the line that it is cancelled
                lblBaseStatus.Text = "Signature Capture was cancelled.  " & lblBaseStatus.Text
                signatureCaptureOK = False
            End If
        ElseIf Not sigImage Is Nothing Then
            If String.IsNullOrEmpty(cboPersonType.Text) Then
                'Set Base Status Text
                lblBaseStatus.Text = ReplaceErrorString("RequiredField", "Person Type ")
                signatureCaptureOK = False
            End If
        Else
            ' check if hardware is available or not, if there is no harware need to let user go otherwise not able to close
            ' this time screen 
            Dim noHardware As Boolean = False
            ' A status showing the hardware error or the no-text error counts as "no hardware".
            ' Either text can only have been placed there by CheckHardware, CheckForErrors or
            ' SetRequiredFields.
            If String.Equals(lblBaseStatus.Text, GetErrorMessageString("Hardware")) Then
                noHardware = True
            End If
            If String.Equals(lblBaseStatus.Text, GetErrorMessageString("NoText")) Then
                noHardware = True
            End If
            ' Without a signature, the No Signature box and a reason are required unless the
            ' status already shows a hardware or no-text error while the tablet is flagged
            ' connected. That case returns False, and btnClose_Click then closes through its own
            ' error-text path.
            If (noHardware = False OrElse _blnHardwareConnected = False) Then
                If Not chkNoSignature.Checked Then                     'CCN is not checked 
                    'Set Base Status Text
                    lblBaseStatus.Text = ReplaceErrorString("CheckBox", "No Signature Available ")
                    signatureCaptureOK = False
                ElseIf String.IsNullOrEmpty(cboReason.Text) Then   'No reason is checked 
                    'Set Base Status Text
                    lblBaseStatus.Text = ReplaceErrorString("RequiredField", "Reason ")
                    signatureCaptureOK = False
                End If
            Else
                ' when no hardware nothing checkbox is checked and its a case when tablet/hardware 
                ' is not there but umqc calling SigCapture, close it because umqc will never get data 
                ' if SigCapture does not reply 
                signatureCaptureOK = False
            End If
        End If
        ' Every validation leaves CanClose equal to its result, and FormClosing cancels the close
        ' when it is False.
        _presenter.MyWorkspace.CanClose = signatureCaptureOK
        Return signatureCaptureOK
    End Function
    Public Sub ValidateSignature()
        If Not sigImage Is Nothing Then
            SaveCapturedSignature(True)
        Else
            SaveCapturedSignature(False)
        End If
    End Sub
    ''' <summary>
    ''' Wraps the prompt for the pad's display into at most four lines, each no wider than 235
    ''' units, after cutting it to _MaxDisplayLength characters. Sets _UserTextTruncated when it
    ''' cuts anything, and BindData reads that flag right after.
    ''' </summary>
    Public Function FormattedTextDisplay(ByVal displayText As String, ByVal g As Graphics) As String
        Dim displayAreaWidth As Integer = 235 ' Display area
        Dim dispMaxLineCount As Integer = 4
        Dim start As Integer
        Dim stringWidth As Integer
        Dim crlfStart As Integer
        Dim lineCount As Integer
        Dim thisChar As String
        Dim formattedText As System.Text.StringBuilder = Nothing
        Dim displayFont As New Font("Arial", 8, FontStyle.Regular)

        'Strip CRLF out of the text
        displayText = displayText.Replace(Environment.NewLine, " ")

        'Truncate text by the max display length if necessary
        If displayText.Length > _MaxDisplayLength Then
            displayText = displayText.Substring(0, _MaxDisplayLength)
            _UserTextTruncated = True
        End If
        'loop through until you cross the display area
        For ix As Integer = 0 To displayText.Length - 1
            'Get the next character from the string
            thisChar = displayText.Substring(ix, 1)

            'Get the accumulated width of the line
            'as if you added the character to display
            'This accumulation is necessary because of
            'kerning, etc.
            If Not Me.tpzSigPlusNet Is Nothing Then
                ' The width is measured from the start of the current line up to this character,
                ' not character by character, so kerning is included. Without the pad control, the
                ' width is estimated as 8 points times the character count. For example, 30
                ' characters give 240, which passes 235, so a line holds at most 29 characters
                ' under the estimate.
                stringWidth = tpzSigPlusNet.LCDStringWidth(displayFont, _
                                         displayText.Substring(start, ix - start + 1))
            Else
                'Hack to calculate form the text size
                'Since we don't always have hardware capabilities ,the signature pad's string width method
                'can not be called in View so, I have calculated string width in diffrent way
                stringWidth = CInt(displayFont.SizeInPoints * displayText.Substring(start, ix - start + 1).Length)
            End If

            ' lineCount goes up on every overflow, even past four. Only the first four overflows
            ' emit a line, cut at the last space seen, or at this character when the line has none.
            If stringWidth > displayAreaWidth Then
                lineCount += 1
                If lineCount <= dispMaxLineCount Then
                    'Add the line to the formatted string
                    If formattedText Is Nothing Then
                        formattedText = New Text.StringBuilder
                    Else
                        formattedText.Append(Environment.NewLine)
                    End If
                    If crlfStart <= start Then crlfStart = ix
                    formattedText.Append(displayText.Substring(start, crlfStart - start).Trim)
                    'Set the start to the beginning of the next line
                    start = crlfStart
                End If
            End If
            'If the character is a space, mark that point
            If thisChar = " " Then
                ' The last space seen becomes the break point for the next wrapped line.
                crlfStart = ix
            End If
        Next

        ' The tail after the last break is appended only while fewer than four lines were emitted.
        ' Otherwise the tail is dropped and the text is marked truncated.
        If lineCount < dispMaxLineCount Then
            If start < displayText.Length Then
                If formattedText Is Nothing Then
                    formattedText = New Text.StringBuilder
                Else
                    formattedText.Append(Environment.NewLine)
                End If
                formattedText.Append(displayText.Substring(start, displayText.Length - start).Trim)
            End If
        Else
            _UserTextTruncated = True
        End If

        If formattedText Is Nothing Then
            formattedText = New Text.StringBuilder
        End If

        'ensures we are not sending more than the max display length
        'Note: text truncated prior to formatting to prevent D-06034
        If formattedText.ToString().Length > _MaxDisplayLength Then
            _UserTextTruncated = True
            Return formattedText.ToString.Substring(0, _MaxDisplayLength)
        Else
            Return formattedText.ToString
        End If
    End Function
    'This method will help to bind bmp file(Signature) into the picturebox
    Public Sub BindPictureBox()
        ' Load the image into the picture box
        picSignature.SizeMode = PictureBoxSizeMode.CenterImage
        picSignature.BackColor = Drawing.Color.White
        picSignature.Image = sigImage
        picSignature.Visible = True
        picSignature.BringToFront()
    End Sub
    Public Function ReplaceErrorString(ByVal errorMsg As String, ByVal replaceText As String) As String
        Dim failureText As String = GetErrorMessageString(errorMsg)
        ' Fills the "{0}" placeholder in the message with the field name.
        Return failureText.Replace("{0}", replaceText)
    End Function
    'To convert Image to Byte array
    Private Shared Function ConvertImageToByteArray(ByVal imageToConvert As System.Drawing.Image, ByVal formatOfImage As System.Drawing.Imaging.ImageFormat) As Byte()
        ' The image is encoded in the given format into memory and returned as bytes.
        Using ms As New MemoryStream()
            imageToConvert.Save(ms, formatOfImage)
            Return ms.ToArray()
        End Using
    End Function

    Private Sub DisplayError(ByVal Failure As String)
        'On any error display the error message
        MessageBox.Show(GetErrorMessageString(Failure), "Signature Pad", MessageBoxButtons.OK, MessageBoxIcon.Error)
    End Sub

    ''' <summary>
    ''' Returns the error code, a space and the public description. btnClose_Click and
    ''' ValidateSignatureCapture compare lblBaseStatus.Text with this exact string, so a change to
    ''' the format breaks those checks.
    ''' </summary>
    Public Function GetErrorMessageString(ByVal failure As String) As String
        Dim errMsg As String = String.Empty
        Dim errorMessageService As TALMEBEX.ErrorMessageController.Interface.Services.IErrorMessageService = _workitem.Services.Get(Of TALMEBEX.ErrorMessageController.Interface.Services.IErrorMessageService)(True)
        Dim errObj As New TALMEBEX.ErrorMessageController.Interface.BusinessEntities.cErrorMessage

        Select Case failure
            Case "Installation"
                errObj = errorMessageService.GetErrorMessage(9530)
                errMsg = errObj.PublicErrorDc
            Case "Hardware"
                errObj = errorMessageService.GetErrorMessage(9525)
                errMsg = errObj.PublicErrorDc
            Case "NoText"
                errObj = errorMessageService.GetErrorMessage(9524)
                errMsg = errObj.PublicErrorDc
            Case "SystemOrHardwareProblem"
                errObj = errorMessageService.GetErrorMessage(9526)
                errMsg = errObj.PublicErrorDc
            Case "RequiredField"
                errObj = errorMessageService.GetErrorMessage(9001)
                errMsg = errObj.PublicErrorDc
            Case "CheckBox"
                errObj = errorMessageService.GetErrorMessage(9528)
                errMsg = errObj.PublicErrorDc
            Case "Exception"
                errObj = errorMessageService.GetErrorMessage(9531)
                errMsg = errObj.PublicErrorDc
        End Select

        'Set Error Message Text
        Return errObj.PublicErrorCd & " " & errMsg

    End Function

    ''' <summary>
    ''' Only empty pad text counts as an error. For an embedded control, the error text becomes the
    ''' pad text, so there is still something to format and display.
    ''' </summary>
    Public Function CheckForErrors(ByVal signatureRequest As TALMEBEX.SignatureCaptureController.Interface.BusinessEntities.SignatureRequest) As Boolean
        _errorText = String.Empty
        Dim foundError As Boolean = False
        If String.IsNullOrEmpty(signatureRequest.SignaturePadText) Then
            foundError = True
            _errorText = GetErrorMessageString("NoText")
            If signatureRequest.IsEmbeddedControl Then
                ' only allow empty text with embedded control 
                signatureRequest.SignaturePadText = _errorText
                _UserText = FormattedTextDisplay(_errorText, Nothing)
            End If

        End If

        Return foundError
    End Function
    ''' <summary>
    ''' Always builds a new response. An image is attached only when isConnected is True and a
    ''' signature was captured, and it is encoded as JPEG. When isConnected is False, a captured
    ''' signature still fills in the signee or person type, but no image is sent.
    ''' </summary>
    Public Sub SaveCapturedSignature(ByVal isConnected As Boolean)
        _signatureResponse = New TALMEBEX.SignatureCaptureController.Interface.BusinessEntities.SignatureResponse
        If (isConnected = True) Then
            If (sigImage IsNot Nothing) Then
                _signatureResponse.ImageCapture = ConvertImageToByteArray(sigImage, System.Drawing.Imaging.ImageFormat.Jpeg)
                _signatureResponse.ErrorMessage = String.Empty

                ' Without signees, the person type combo holds strings. With signees, it holds
                ' Guid Ids. The casts here must match the binding in BindData.
                If _signatureRequest.Signees Is Nothing OrElse _signatureRequest.Signees.Count <= 0 Then
                    _signatureResponse.PersonType = DirectCast(cboPersonType.SelectedValue, String)
                    _signatureResponse.ProofOfId = String.Empty
                Else
                    _signatureResponse.FMemId = CType(cboPersonType.SelectedValue, Guid)
                    _signatureResponse.ProofOfId = DirectCast(cboProofOfIdentity.SelectedValue, String)
                End If

                _signatureResponse.ReasonCode = String.Empty
                _signatureResponse.ReasonText = String.Empty
            Else
                _signatureResponse.ImageCapture = Nothing
                _signatureResponse.ErrorMessage = _errorText

                If _signatureRequest.Signees Is Nothing OrElse _signatureRequest.Signees.Count <= 0 Then
                    _signatureResponse.PersonType = String.Empty
                    _signatureResponse.ProofOfId = String.Empty
                Else
                    _signatureResponse.FMemId = Guid.Empty
                    _signatureResponse.ProofOfId = String.Empty
                End If

                _signatureResponse.ReasonText = cboReason.Text
                _signatureResponse.ReasonCode = DirectCast(cboReason.SelectedValue, String)
            End If
        Else
            _signatureResponse.ImageCapture = Nothing
            If (sigImage IsNot Nothing) Then
                _signatureResponse.ErrorMessage = String.Empty

                If _signatureRequest.Signees Is Nothing OrElse _signatureRequest.Signees.Count <= 0 Then
                    _signatureResponse.PersonType = DirectCast(cboPersonType.SelectedValue, String)
                    _signatureResponse.ProofOfId = String.Empty
                Else
                    _signatureResponse.FMemId = CType(cboPersonType.SelectedValue, Guid)
                    _signatureResponse.ProofOfId = DirectCast(cboProofOfIdentity.SelectedValue, String)
                End If

                _signatureResponse.ReasonCode = String.Empty
                _signatureResponse.ReasonText = String.Empty
            Else
                _signatureResponse.ImageCapture = Nothing
                _signatureResponse.ErrorMessage = _errorText
                If _signatureRequest.Signees Is Nothing OrElse _signatureRequest.Signees.Count <= 0 Then
                    _signatureResponse.PersonType = String.Empty
                    _signatureResponse.ProofOfId = String.Empty
                Else
                    _signatureResponse.FMemId = Nothing
                    _signatureResponse.ProofOfId = String.Empty
                End If


                _signatureResponse.ReasonText = cboReason.Text
                _signatureResponse.ReasonCode = DirectCast(cboReason.SelectedValue, String)
            End If
        End If

        ' Capped at 500 characters, the same limit used for lblPrompt in BindData.
        If _signatureRequest.SignaturePadText.Length > 500 Then
            _signatureResponse.SignaturePadText = _signatureRequest.SignaturePadText.Substring(0, 500)
        Else
            _signatureResponse.SignaturePadText = _signatureRequest.SignaturePadText
        End If

        _signatureResponse.SPP_ID = _presenter.SPP_ID
    End Sub
    ''' <summary>
    ''' Works out the current error text. CanClose and the Close button are enabled only when that
    ''' text is empty. It runs on every combo or checkbox change.
    ''' </summary>
    Public Sub SetRequiredFields()
        extWICExtender.SetRequired(lblPersonType, (_blnHardwareConnected AndAlso Not chkNoSignature.Checked))
        If Not _signatureRequest.Signees Is Nothing AndAlso _signatureRequest.Signees.Count > 0 Then
            extWICExtender.SetRequired(lblProofOfIdentity, False)
        End If

        extWICExtender.SetRequired(lblReason, chkNoSignature.Checked)

        _errorText = ""
        If chkNoSignature.Checked Then
            If String.IsNullOrEmpty(cboReason.SelectedValue) Then
                _errorText = ReplaceErrorString("RequiredField", "Reason ")
            End If
        Else
            If _blnHardwareConnected Then
                cboPersonType.Enabled = _blnHardwareConnected
                If _signatureRequest.Signees IsNot Nothing AndAlso _signatureRequest.Signees.Count > 0 Then
                    ' No signee chosen yet: proof of identity is reset and locked until a signee
                    ' is selected.
                    If cboPersonType.SelectedValue Is Nothing OrElse CType(cboPersonType.SelectedValue, Guid).Equals(Guid.Empty) Then

                        extWICExtender.SetRequired(lblProofOfIdentity, False)
                        cboProofOfIdentity.Enabled = False
                        cboProofOfIdentity.SelectedIndex = 0

                        _errorText = ReplaceErrorString("RequiredField", "Signee ")
                    Else
                        If (String.IsNullOrWhiteSpace(cboProofOfIdentity.SelectedValue)) Then
                            extWICExtender.SetRequired(lblProofOfIdentity, True)
                            cboProofOfIdentity.Enabled = True
                            _errorText = ReplaceErrorString("RequiredField", "Proof of Identity ")
                        Else
                            If sigImage Is Nothing Then
                                ' Three spaces make the error text non-empty, so Close stays
                                ' disabled and CanClose stays False until a signature image
                                ' exists, while the status bar still looks blank.
                                _errorText = "   "
                            End If

                        End If
                    End If
                Else
                    If (String.IsNullOrEmpty(cboPersonType.Text)) Then
                        _errorText = ReplaceErrorString("RequiredField", "Person Type ")
                    Else
                        ' can be cases when required field empty but signature was captured
                        ' in that case need to show the picture not the requred field error message
                        If sigImage Is Nothing Then
                            _errorText = "   "
                        End If

                    End If
                End If
            Else
                ' With the tablet flagged as disconnected and No Signature unchecked, the hardware
                ' error blocks closing.
                _errorText = GetErrorMessageString("Hardware")
            End If
        End If

        lblBaseStatus.Text = _errorText

        _presenter.MyWorkspace.CanClose = (_errorText.Length = 0)

        btnClose.Enabled = (_errorText.Length = 0)
    End Sub
#End Region
End Class
