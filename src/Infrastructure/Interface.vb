Namespace Global.TALMEBEX.Infrastructure.[Interface]

    Public Module WICExtensions
        ''' <summary>Whether two strings are equal, case aside.</summary>
        <System.Runtime.CompilerServices.Extension()>
        Public Function IsEqual(value As String, other As String) As Boolean
            Return String.Equals(value, other, StringComparison.OrdinalIgnoreCase)
        End Function
    End Module

    ''' <summary>The presenter of a view: its WorkItem is injected, the view sets itself as View.</summary>
    Public MustInherit Class Presenter(Of TView)

        <Microsoft.Practices.CompositeUI.ServiceDependency()>
        Public Property WorkItem As Microsoft.Practices.CompositeUI.WorkItem

        Public Property View As TView

        ''' <summary>Called by the view when it is ready to be filled.</summary>
        Public Overridable Sub OnViewReady()
        End Sub

        Protected Overridable Sub CloseView()
            Dim form As Form = TryCast(CObj(View), Form)
            If form IsNot Nothing Then form.Close()
        End Sub

        ''' <summary>Shows the wait cursor while the view is busy.</summary>
        Protected Sub LockMouse()
            Cursor.Current = Cursors.WaitCursor
        End Sub

        Protected Sub UnLockMouse()
            Cursor.Current = Cursors.Default
        End Sub

    End Class

End Namespace

Namespace Global.TALMEBEX.Infrastructure.[Interface].Services
    ''' <summary>Translates between the client's entities and the services' entities.</summary>
    Public Interface IEntityTranslatorService
    End Interface
End Namespace

Namespace Global.TALMEBEX.Infrastructure.[Interface].BusinessEntities

    ''' <summary>A list of business entities that can be searched by the values of their properties.</summary>
    Public Class ClientList(Of T)
        Inherits List(Of T)

        ''' <summary>The items whose properties, named by the keys, equal every value given.</summary>
        Public Function FindIntheList(criteria As Hashtable) As ClientList(Of T)
            Dim found As New ClientList(Of T)
            For Each item As T In Me
                Dim matches As Boolean = True
                For Each criterion As DictionaryEntry In criteria
                    matches = matches AndAlso Object.Equals(GetType(T).GetProperty(CStr(criterion.Key)).GetValue(item, Nothing), criterion.Value)
                Next
                If matches Then found.Add(item)
            Next
            Return found
        End Function

    End Class

End Namespace

Namespace Global.TALMEBEX.Infrastructure.Library.UI

    ''' <summary>The workspace that shows a smart part as a modal window.</summary>
    Public Class WindowWorkspace
        ''' <summary>Whether the smart part shown may close; the smart part keeps it up to date.</summary>
        Public Property CanClose As Boolean = True

        Public Sub Show(smartPart As Object)
            DirectCast(smartPart, Form).ShowDialog()
        End Sub
    End Class

End Namespace
