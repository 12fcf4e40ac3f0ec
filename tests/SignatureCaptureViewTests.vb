Imports System.Reflection
Imports SignatureCaptureExample
Imports TALMEBEX.Infrastructure.Library.UI
Imports TALMEBEX.SignatureCaptureController
Imports TALMEBEX.SignatureCaptureController.Interface.BusinessEntities
Imports Topaz
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>The popup, built and joined as the example program does, driven through its controls and the pad.</summary>
Public Class SignatureCaptureViewTests
    Implements IDisposable

    ''' <summary>
    ''' The pad text the tests expect for RtsRequest: the back end's prompt for RTS in EN, with the
    ''' request's Variable put in its {0}.
    ''' </summary>
    Private Const Prompt As String = "I agree that my health records may be released to Riverside Clinic."
    Private ReadOnly _workspace As New WindowWorkspace
    Private _view As SignatureCaptureView

    ''' <summary>
    ''' There are no signees, so the popup offers the person types. SignatureType and LanguageCd are
    ''' set, so the pad text comes from the prompt service, not from SignaturePadText.
    ''' </summary>
    Private Shared Function RtsRequest() As SignatureRequest
        Return New SignatureRequest With {.PersonType = New List(Of String) From {"Patient", "Guardian"},
                                          .SignatureType = "RTS", .LanguageCd = "EN", .Variable = "Riverside Clinic"}
    End Function

    ''' <summary>
    ''' Builds the view as Program does but shows it modeless, because the workspace's ShowDialog
    ''' would block the test until the form closed. DoEvents then handles the messages that showing
    ''' the form queued, before the test looks at it.
    ''' </summary>
    Private Sub Open(request As SignatureRequest)
        _view = Program.BuildView(request, _workspace)
        _view.Show()
        Application.DoEvents()
    End Sub

    ''' <summary>
    ''' Controls(name) looks only at the form's direct children, so every control the tests use must
    ''' sit on the form itself. A name not found there gives Nothing.
    ''' </summary>
    Private Function Find(Of T As Control)(name As String) As T
        Return DirectCast(_view.Controls(name), T)
    End Function

    ''' <summary>
    ''' The text of the status line that BaseClass_Simple_Popup docks along the bottom, where the
    ''' tests expect the popup's error and required-field messages.
    ''' </summary>
    Private ReadOnly Property Status As String
        Get
            Return Find(Of Label)("lblBaseStatus").Text
        End Get
    End Property

    ''' <summary>Raises a mouse event on the pad at a point of its 240 x 128 LCD.</summary>
    Private Sub Pen(mouseEvent As String, lcdX As Integer, lcdY As Integer)
        Dim pad As SigPlusNET = Find(Of SigPlusNET)("tpzSigPlusNet")
        ' Maps an LCD point to a pixel that maps back to it through the stub's x * 240 \ Width.
        ' With a pad 300 pixels wide, LCD x 70 gives (21000 + 150) \ 240 = 88, and 88 * 240 \ 300
        ' = 70. Without the half-width term it would give 87, which comes back as 69.
        Dim args As New MouseEventArgs(MouseButtons.Left, 1, (lcdX * pad.Width + pad.Width \ 2) \ 240, (lcdY * pad.Height + pad.Height \ 2) \ 128, 0)
        ' OnMouseDown and the other handlers are Protected, so they are called through reflection.
        ' Invoke on Control's virtual method still runs the pad's override, which records the ink
        ' and raises PenDown or PenUp.
        GetType(Control).GetMethod(mouseEvent, BindingFlags.NonPublic Or BindingFlags.Instance).Invoke(pad, New Object() {args})
    End Sub

    ''' <summary>
    ''' A down and an up at one point. While the pad captures, the down adds a one-point stroke,
    ''' which a hotspot containing that point counts.
    ''' </summary>
    Private Sub Tap(lcdX As Integer, lcdY As Integer)
        Pen("OnMouseDown", lcdX, lcdY)
        Pen("OnMouseUp", lcdX, lcdY)
    End Sub

    ''' <summary>
    ''' The point the tests tap as the pad's OK button.
    ''' </summary>
    Private Sub TapOk()
        Tap(160, 117)
    End Sub

    ''' <summary>
    ''' One stroke of three points, since the pen-up adds no point, then OK.
    ''' </summary>
    Private Sub SignAndTapOk()
        Pen("OnMouseDown", 70, 80)
        Pen("OnMouseMove", 130, 65)
        Pen("OnMouseMove", 200, 100)
        Pen("OnMouseUp", 200, 100)
        TapOk()
    End Sub

    ''' <summary>
    ''' Checking No Signature alone must make the reason required. Index 0 is the blank entry
    ''' WICComboBox puts first, so 1 to 3 pick real reasons, and the tests expect codes 01 to 03 for
    ''' them.
    ''' </summary>
    Private Sub ChooseNoSignatureWithReason(reasonIndex As Integer)
        Find(Of CheckBox)("chkNoSignature").Checked = True
        Assert.Equal("9001 Reason is a required field.", Status)
        Find(Of ComboBox)("cboReason").SelectedIndex = reasonIndex
    End Sub

    ''' <summary>
    ''' SIGPAD_NOT_ATTACHED is process-wide. That is why it is cleared after each test, and why the
    ''' assembly runs its tests one at a time.
    ''' </summary>
    Public Sub Dispose() Implements IDisposable.Dispose
        Environment.SetEnvironmentVariable("SIGPAD_NOT_ATTACHED", Nothing)
        _workspace.CanClose = True
        If _view IsNot Nothing AndAlso Not _view.IsDisposed Then _view.Dispose()
    End Sub

    <Fact>
    Public Sub OpensWithThePromptOfTheServiceActiveReasonsOnlyAndRefusesToCloseUntilSigned()
        Open(RtsRequest())

        Assert.Equal(Prompt, Find(Of Label)("lblPrompt").Text)
        Dim reasons As ComboBox = Find(Of ComboBox)("cboReason")
        ' The blank first entry from WICComboBox, then only the active reasons.
        Assert.Equal({"", "Patient unable to sign", "Patient refused to sign", "Signature pad unavailable"},
                     reasons.Items.Cast(Of Object).Select(AddressOf reasons.GetItemText))
        Assert.Equal("Guardian", Find(Of ComboBox)("cboPersonType").Text)
        Assert.True(Find(Of Button)("btnCancel").Visible)
        Assert.False(Find(Of Button)("btnClose").Enabled)
        ' Close on a form shown modeless disposes it unless closing is cancelled. A view still
        ' undisposed here shows that the unsigned popup refused to close.
        _view.Close()
        Assert.False(_view.IsDisposed)
    End Sub

    <Fact>
    Public Sub SignatureAndOkGiveAJpegResponseWithPersonTypeText()
        Open(RtsRequest())
        SignAndTapOk()

        Assert.True(Find(Of PictureBox)("picSignature").Visible)
        Find(Of Button)("btnClose").PerformClick()
        Dim response As SignatureResponse = _view.SignatureResponse
        ' FF D8 is the start-of-image marker that begins every JPEG.
        Assert.Equal(New Byte() {&HFF, &HD8}, response.ImageCapture.Take(2))
        Assert.Equal("Guardian", response.PersonType)
        Assert.Equal(Prompt, response.SignaturePadText)
        ' The id of the prompt the service returned for RTS and EN.
        Assert.Equal(New Guid("6f1c2a3e-0b7d-4c55-9a1e-2d3b4c5d6e7f"), response.SPP_ID)
        Assert.True(_view.IsDisposed)
    End Sub

    <Fact>
    Public Sub SigneeNeedsAProofOfIdentityAndIsReturnedWithIt()
        Dim signeeId As Guid = Guid.NewGuid()
        Open(New SignatureRequest With {.SignaturePadText = "I consent to treatment.",
                                        .Signees = New List(Of Signee) From {New Signee With {.Name = "Ann Lee", .Id = signeeId}}})
        Assert.Equal("9001 Proof of Identity is a required field.", Status)
        Assert.False(Find(Of Button)("btnCancel").Visible)

        ' Index 0 is the blank entry, so 2 picks the second proof, which the response carries as
        ' 02.
        Find(Of ComboBox)("cboProofOfIdentity").SelectedIndex = 2
        SignAndTapOk()
        _view.ValidateSignature()

        Assert.Equal(signeeId, _view.SignatureResponse.FMemId)
        Assert.Equal("02", _view.SignatureResponse.ProofOfId)
        Assert.NotNull(_view.SignatureResponse.ImageCapture)
    End Sub

    <Fact>
    Public Sub OkWithoutInkCapturesNothingAndArmsThePadAgain()
        Open(RtsRequest())
        ' OK with no ink must capture nothing and leave Close disabled. The signing that follows
        ' shows the pad still takes ink.
        TapOk()
        Assert.False(Find(Of PictureBox)("picSignature").Visible)
        Assert.False(Find(Of Button)("btnClose").Enabled)

        SignAndTapOk()
        Assert.True(Find(Of PictureBox)("picSignature").Visible)
    End Sub

    <Fact>
    Public Sub CancelOnThePadIsReportedAndClosesOnceNoSignatureHasAReason()
        Open(RtsRequest())
        ' The point the tests tap as the pad's cancel button. With no reason given, the status
        ' also carries message 9528.
        Tap(90, 117)
        Assert.Equal("Signature Capture was cancelled.  9528 No Signature Available must be checked when no signature is captured.", Status)

        ChooseNoSignatureWithReason(3)
        ' Called directly rather than by tapping. Now that No Signature has a reason, the popup
        ' closes this time.
        _view.LCDCancelButtonClick()
        Assert.True(_view.IsDisposed)
        Assert.Equal("03", _view.SignatureResponse.ReasonCode)
    End Sub

    <Fact>
    Public Sub NoSignatureWithAReasonClosesWithTheReasonAndNoImage()
        Open(RtsRequest())
        ChooseNoSignatureWithReason(1)
        Find(Of Button)("btnClose").PerformClick()

        Assert.True(_view.IsDisposed)
        Assert.Null(_view.SignatureResponse.ImageCapture)
        Assert.Equal("01", _view.SignatureResponse.ReasonCode)
        Assert.Equal("Patient unable to sign", _view.SignatureResponse.ReasonText)
    End Sub

    <Fact>
    Public Sub RepeatCaptureClearsTheSignature()
        Open(RtsRequest())
        SignAndTapOk()
        Find(Of Button)("btnRepeatCapture").PerformClick()

        Assert.False(Find(Of PictureBox)("picSignature").Visible)
        Assert.False(Find(Of Button)("btnClose").Enabled)
        Assert.Equal("Guardian", Find(Of ComboBox)("cboPersonType").Text)
    End Sub

    <Fact>
    Public Sub CancelButtonClosesWithoutValidation()
        Open(RtsRequest())
        Find(Of Button)("btnCancel").PerformClick()

        Assert.True(_view.IsDisposed)
        Assert.Null(_view.SignatureResponse)
    End Sub

    <Fact>
    Public Sub WithoutTabletTheHardwareErrorShowsAndNoSignatureStillCloses()
        ' Set before Open, so the popup's checks when it loads already find no pad.
        Environment.SetEnvironmentVariable("SIGPAD_NOT_ATTACHED", "1")
        Open(RtsRequest())
        Assert.Equal("9525 The signature pad is not connected.", Status)
        Assert.False(Find(Of ComboBox)("cboPersonType").Enabled)

        ChooseNoSignatureWithReason(2)
        Find(Of Button)("btnClose").PerformClick()
        Assert.Equal("02", _view.SignatureResponse.ReasonCode)
    End Sub

    <Fact>
    Public Sub MissingPadTextLocksThePopup()
        ' No signature type or language is given, so the pad text comes from SignaturePadText,
        ' which is empty.
        Open(New SignatureRequest With {.PersonType = New List(Of String) From {"Patient"}, .SignaturePadText = ""})

        Assert.Equal("9524 There is no text to display on the signature pad.", Status)
        Assert.False(Find(Of CheckBox)("chkNoSignature").Enabled)
        Assert.False(Find(Of ComboBox)("cboPersonType").Enabled)
    End Sub

    <Fact>
    Public Sub MissingPadTextOfAnEmbeddedPopupBecomesTheErrorAndThePadIsArmed()
        ' The same empty text, but embedded: the popup stays usable, and the error text ends up as
        ' the response's SignaturePadText.
        Open(New SignatureRequest With {.PersonType = New List(Of String) From {"Patient"}, .SignaturePadText = "", .IsEmbeddedControl = True})
        SignAndTapOk()
        Find(Of Button)("btnClose").PerformClick()

        Assert.Equal("9524 There is no text to display on the signature pad.", _view.SignatureResponse.SignaturePadText)
        Assert.NotNull(_view.SignatureResponse.ImageCapture)
    End Sub

    <Fact>
    Public Sub FormattedTextDisplayWrapsIntoFourLinesAndTruncates()
        ' FormattedTextDisplay is called on a view that is built but never shown.
        _view = Program.BuildView(RtsRequest(), _workspace)
        Assert.Equal("Please sign below.", _view.FormattedTextDisplay("Please sign below.", Nothing))

        ' Twelve copies of a 22-character sentence make 264 characters, more than four lines hold.
        ' The four lines joined by spaces must be a beginning of the text, between 100 and 180
        ' characters long.
        Dim text As String = String.Concat(Enumerable.Repeat("I agree to the terms. ", 12))
        Dim lines As String() = _view.FormattedTextDisplay(text, Nothing).Split({Environment.NewLine}, StringSplitOptions.None)
        Assert.Equal(4, lines.Length)
        Assert.StartsWith(String.Join(" ", lines), text)
        Assert.InRange(String.Join(" ", lines).Length, 100, 180)
    End Sub

End Class

Public Class SignatureErrorCheckTests

    <Fact>
    Public Sub IsHardwareConnectedAnswersWhetherTheTestWriteSucceeds()
        ' The stub's LCDWriteString throws while SIGPAD_NOT_ATTACHED is set, so the check turns
        ' False. Finally clears the variable even when the assert fails, so later tests see an
        ' attached pad.
        Dim check As New SignatureErrorCheck
        Assert.True(check.IsHardwareConnected())
        Environment.SetEnvironmentVariable("SIGPAD_NOT_ATTACHED", "1")
        Try
            Assert.False(check.IsHardwareConnected())
        Finally
            Environment.SetEnvironmentVariable("SIGPAD_NOT_ATTACHED", Nothing)
        End Try
    End Sub

    ''' <summary>
    ''' Each line, the last one too, ends in a newline and holds at most 45 characters. In the first
    ''' case the first line is exactly 45. From the second line on, the space at a break begins the
    ''' next line, as in " released", and the third case breaks inside a word.
    ''' </summary>
    <Theory>
    <InlineData("Sign below so that we may release the records to the clinic today.", "Sign below so that we may release the records|| to the clinic today.||")>
    <InlineData("I agree that my health records may be released to the clinic named below.", "I agree that my health records may be|| released to the clinic named below.||")>
    <InlineData("Abcdefghijklmnopqrstuvwxyzabcdefghijklmnopqrstuvwxyzabcd efg", "Abcdefghijklmnopqrstuvwxyzabc||defghijklmnopqrstuvwxyzabcd efg||")>
    <InlineData("Please sign here so that the clinic may release your health records to the named doctor.", "Please sign here so that the clinic may|| release your health records to the named|| doctor.||")>
    Public Sub FormattedTextDisplayWrapsAt45Columns(text As String, expected As String)
        Assert.Equal(expected.Replace("||", Environment.NewLine), New SignatureErrorCheck().FormattedTextDisplay(text))
    End Sub

End Class
