Namespace Global.TALMEBEX.CodeController.[Interface].Services
    ''' <summary>Reads the code lists of the clinic application.</summary>
    Public Interface ICodeService
        ''' <summary>The code list of the given type; with includeInactive False, its active codes only.</summary>
        Function GetCodeList(codeType As Integer, includeInactive As Boolean) As BusinessEntities.cCodeType
    End Interface
End Namespace

Namespace Global.TALMEBEX.CodeController.[Interface].BusinessEntities

    ''' <summary>One code of a code list; Status "A" marks an active code.</summary>
    Public Class cCode
        Public Property AssignedCd As String
        Public Property LongDc As String
        Public Property Status As String
    End Class

    ''' <summary>A code list as the code service returns it.</summary>
    Public Class cCodeType
        Public Property cCodeList As New TALMEBEX.Infrastructure.Interface.BusinessEntities.ClientList(Of cCode)
    End Class

End Namespace
