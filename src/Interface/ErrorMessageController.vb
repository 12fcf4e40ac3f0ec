Namespace Global.TALMEBEX.ErrorMessageController.[Interface].Services
    ''' <summary>Reads the error messages of the clinic application by number.</summary>
    Public Interface IErrorMessageService
        ''' <summary>The message of that number, or Nothing when there is none.</summary>
        Function GetErrorMessage(errorNumber As Integer) As BusinessEntities.cErrorMessage
    End Interface
End Namespace

Namespace Global.TALMEBEX.ErrorMessageController.[Interface].BusinessEntities
    Public Class cErrorMessage
        Public Property PublicErrorCd As Integer
        Public Property PublicErrorDc As String
    End Class
End Namespace
