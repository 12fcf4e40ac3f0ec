Namespace Global.TALMEBEX.SignaturePadPromptController.[Interface].Services
    ''' <summary>Reads the prompts shown on the signature pad.</summary>
    Public Interface ISignaturePadPromptService
        ''' <summary>The prompt for a signature type and language, or Nothing when there is none.</summary>
        Function GetSignaturePadPrompt(signatureType As String, languageCd As String) As BusinessEntities.cSignaturePadPromptReadonly
    End Interface
End Namespace

Namespace Global.TALMEBEX.SignaturePadPromptController.[Interface].BusinessEntities
    ''' <summary>A signature pad prompt: its text, where {0} takes the request's variable data, and its id.</summary>
    Public Class cSignaturePadPromptReadonly
        Public ReadOnly Property ID As Guid
        Public ReadOnly Property DisplayText As String

        Public Sub New(id As Guid, displayText As String)
            Me.ID = id
            Me.DisplayText = displayText
        End Sub
    End Class
End Namespace
