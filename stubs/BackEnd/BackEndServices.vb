' Stand-in for the clinic application's back end, a server that can't be had here: the code, error
' message and signature pad prompt services answer from the rows of BackEnd.txt. A code list, number
' or prompt that is not there finds nothing.
Imports TALMEBEX.CodeController.Interface.BusinessEntities
Imports TALMEBEX.CodeController.Interface.Services
Imports TALMEBEX.ErrorMessageController.Interface.BusinessEntities
Imports TALMEBEX.ErrorMessageController.Interface.Services
Imports TALMEBEX.SignaturePadPromptController.Interface.BusinessEntities
Imports TALMEBEX.SignaturePadPromptController.Interface.Services

Namespace BackEnd

    Public Class BackEndServices
        Implements ICodeService, IErrorMessageService, ISignaturePadPromptService

        Private ReadOnly _rows As New List(Of String())

        Public Sub New()
            Using reader As New IO.StreamReader(GetType(BackEndServices).Assembly.GetManifestResourceStream("BackEnd.txt"))
                Do While reader.Peek() >= 0
                    Dim line As String = reader.ReadLine()
                    If line.Length > 0 AndAlso Not line.StartsWith("#") Then _rows.Add(line.Split(ControlChars.Tab))
                Loop
            End Using
        End Sub

        ''' <summary>The rows of a kind whose first fields equal the keys given.</summary>
        Private Function Rows(kind As String, ParamArray keys() As String) As List(Of String())
            Return _rows.FindAll(Function(row) row(0) = kind AndAlso keys.SequenceEqual(row.Skip(1).Take(keys.Length)))
        End Function

        Public Function GetCodeList(codeType As Integer, includeInactive As Boolean) As cCodeType Implements ICodeService.GetCodeList
            Dim codes As New cCodeType
            For Each row As String() In Rows("code", codeType.ToString())
                If includeInactive OrElse row(3) = "A" Then
                    codes.cCodeList.Add(New cCode With {.AssignedCd = row(2), .Status = row(3), .LongDc = row(4)})
                End If
            Next
            Return codes
        End Function

        Public Function GetErrorMessage(errorNumber As Integer) As cErrorMessage Implements IErrorMessageService.GetErrorMessage
            For Each row As String() In Rows("error", errorNumber.ToString())
                Return New cErrorMessage With {.PublicErrorCd = errorNumber, .PublicErrorDc = row(2)}
            Next
            Return Nothing
        End Function

        Public Function GetSignaturePadPrompt(signatureType As String, languageCd As String) As cSignaturePadPromptReadonly Implements ISignaturePadPromptService.GetSignaturePadPrompt
            For Each row As String() In Rows("prompt", signatureType, languageCd)
                Return New cSignaturePadPromptReadonly(New Guid(row(3)), row(4))
            Next
            Return Nothing
        End Function

    End Class

End Namespace
