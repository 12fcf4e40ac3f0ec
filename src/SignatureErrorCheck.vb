Imports Topaz
Imports System.Drawing
Imports TALMEBEX.SignatureCaptureController.Interface.BusinessEntities

Public Class SignatureErrorCheck
    Dim sigPlusPad As New SigPlusNET()
    Dim strSig As String
    Dim sigImage As Image
    Dim imgNull As Image
    Private _signatureRequest As SignatureRequest
    Private _signatureResponse As SignatureResponse
    Private _blnHardwareConnected As Boolean = True

    Public Function IsHardwareConnected() As Boolean
        'Try to Initialize the screen (w/o setting up action listeners
        ' setup sigPlusPad
        Dim blnHardwareDisconnected As Boolean = False

        ' The pad is initialised again after the test write, so it is left in the same state
        ' either way.
        InitializeTablet()

        ' Set font for the display
        Try

            Using font As New Font("Verdana", 9.75F, FontStyle.Regular, GraphicsUnit.Point)
                '(page, row, col, mode, font, data)
                sigPlusPad.LCDWriteString(0, 2, 5, 0, font, FormattedTextDisplay("TEST"))
            End Using

            ' Default state - lcd is off, capture mode is off

            InitializeTablet()
            blnHardwareDisconnected = False

        Catch e As AccessViolationException
            blnHardwareDisconnected = True
        End Try

        _blnHardwareConnected = Not blnHardwareDisconnected
        Return _blnHardwareConnected
    End Function
    Public Sub InitializeTablet()
        ' Note - tablet MUST be set BEFORE LCDSetWindow
        sigPlusPad.SetTabletXStart(500)
        sigPlusPad.SetTabletXStop(2650)
        sigPlusPad.SetTabletYStart(400)
        sigPlusPad.SetTabletYStop(2100)
        sigPlusPad.SetTabletLogicalXSize(2150)
        sigPlusPad.SetTabletLogicalYSize(1700)

        ' show lcd
        sigPlusPad.LCDSetWindow(0, 0, 1, 1)
        sigPlusPad.SetSigWindow(0, 0, 0, 1, 1)
        sigPlusPad.LCDRefresh(0, 0, 0, 240, 128)
        sigPlusPad.SetLCDCaptureMode(2)
        sigPlusPad.SetTabletState(1)
        sigPlusPad.ClearTablet()
    End Sub
    Public Function FormattedTextDisplay(ByVal displayText As String) As String
        Dim formattedText As String = String.Empty
        Dim charsBack As Integer = 0

        ' One line per pass until the text is used up; an empty string returns an empty string,
        ' and Nothing throws here.
        Do While displayText.Length > 0

            If displayText.Length > 45 Then
                '======= If the next word is a space, then hack off the line at 45 characters ============
                If Char.IsWhiteSpace(displayText(45)) Then
                    ' create a new line with all text up to and including the current word 
                    formattedText = formattedText & displayText.Substring(0, 45) & Environment.NewLine
                    ' The remainder starts with the whitespace found at index 45.
                    displayText = displayText.Substring(45, displayText.Length - 45)
                Else
                    '======= Otherwise,hack off the line at the next space, within 15 characters ===============
                    charsBack = 1
                    ' Walks back from index 44 to index 30 looking for whitespace, e.g. a space at
                    ' index 40 gives charsBack = 5 and a 40-character line.
                    Do While Not Char.IsWhiteSpace(displayText(45 - charsBack))
                        charsBack = charsBack + 1
                        If charsBack > 15 Then
                            ' With no space in range, charsBack ends at 16 and the line is cut at 29
                            ' characters, mid-word.
                            Exit Do
                        End If
                    Loop
                    formattedText = formattedText & displayText.Substring(0, 45 - charsBack) & Environment.NewLine
                    displayText = displayText.Substring(45 - charsBack, displayText.Length - 45 + charsBack)
                End If

            Else
                ' End of string
                formattedText = formattedText & displayText & Environment.NewLine
                displayText = String.Empty
            End If
        Loop

        Return formattedText

    End Function
End Class
