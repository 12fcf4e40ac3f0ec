Namespace Global.TALMEBEX.SignatureCaptureController.[Interface].BusinessEntities

    ''' <summary>
    ''' What the caller asks of the signature popup. Without signees, the person types to choose from;
    ''' the pad text comes from SignaturePadText unless a signature type or language is given, in which
    ''' case the prompt service supplies it with Variable filled in.
    ''' </summary>
    Public Class SignatureRequest
        Public Property Signees As New List(Of Signee)
        Public Property PersonType As New List(Of String)
        Public Property SignatureType As String
        Public Property LanguageCd As String
        Public Property Variable As String
        Public Property SignaturePadText As String
        Public Property IsEmbeddedControl As Boolean
    End Class

    ''' <summary>A person who may sign.</summary>
    Public Class Signee
        Public Property Name As String
        Public Property Id As Guid
    End Class

    ''' <summary>What the popup leaves: the signature as a JPEG, or the reason why there is none.</summary>
    Public Class SignatureResponse
        Public Property ImageCapture As Byte()
        Public Property ErrorMessage As String
        Public Property PersonType As String
        Public Property ProofOfId As String
        Public Property FMemId As Guid
        Public Property ReasonCode As String
        Public Property ReasonText As String
        Public Property SignaturePadText As String
        Public Property SPP_ID As Guid
    End Class

End Namespace
