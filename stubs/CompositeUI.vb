' Stand-in for the Composite UI Application Block and ObjectBuilder, which no registry serves:
' only the attributes, the WorkItem with its services and workspaces, and the building of an
' object with its dependencies that the signature capture part and its host use.
Imports System.Reflection

Namespace Microsoft.Practices.CompositeUI

    ''' <summary>Marks a constructor parameter or a property to be filled from the WorkItem's services.</summary>
    <AttributeUsage(AttributeTargets.Parameter Or AttributeTargets.Property)>
    Public NotInheritable Class ServiceDependencyAttribute
        Inherits Attribute
    End Class

    Public Class WorkItem
        Public ReadOnly Property Services As New ServiceCollection
        ''' <summary>The workspaces of the work item, by name.</summary>
        Public ReadOnly Property Workspaces As New Dictionary(Of String, Object)

        ''' <summary>
        ''' Builds an object as Composite UI does: ServiceDependency parameters and properties come from
        ''' Services (the WorkItem itself for a WorkItem), CreateNew properties get a new object built
        ''' the same way.
        ''' </summary>
        Public Function BuildNew(Of TItem)() As TItem
            Return DirectCast(BuildNew(GetType(TItem)), TItem)
        End Function

        Private Function BuildNew(itemType As Type) As Object
            Dim constructor As ConstructorInfo = itemType.GetConstructors()(0)
            Dim arguments As New List(Of Object)
            For Each parameter As ParameterInfo In constructor.GetParameters()
                arguments.Add(If(parameter.IsDefined(GetType(ServiceDependencyAttribute), False),
                                 Dependency(parameter.ParameterType), Nothing))
            Next
            Dim item As Object = constructor.Invoke(arguments.ToArray())
            For Each prop As PropertyInfo In itemType.GetProperties()
                If prop.IsDefined(GetType(ServiceDependencyAttribute), True) Then
                    prop.SetValue(item, Dependency(prop.PropertyType), Nothing)
                ElseIf prop.IsDefined(GetType(ObjectBuilder.CreateNewAttribute), True) Then
                    prop.SetValue(item, BuildNew(prop.PropertyType), Nothing)
                End If
            Next
            Return item
        End Function

        Private Function Dependency(dependencyType As Type) As Object
            If dependencyType Is GetType(WorkItem) Then Return Me
            Return Services.Get(dependencyType, False)
        End Function
    End Class

    ''' <summary>The services of a WorkItem, one per type it is registered as.</summary>
    Public Class ServiceCollection
        Private ReadOnly _services As New Dictionary(Of Type, Object)

        Public Sub Add(Of TService)(service As TService)
            _services(GetType(TService)) = service
        End Sub

        Public Function [Get](Of TService)(ensureExists As Boolean) As TService
            Return DirectCast([Get](GetType(TService), ensureExists), TService)
        End Function

        Public Function [Get](serviceType As Type, ensureExists As Boolean) As Object
            Dim service As Object = Nothing
            If Not _services.TryGetValue(serviceType, service) AndAlso ensureExists Then
                Throw New InvalidOperationException("No service of type " & serviceType.FullName & " is registered.")
            End If
            Return service
        End Function
    End Class

End Namespace

Namespace Microsoft.Practices.CompositeUI.SmartParts
    ''' <summary>Marks a class as a smart part that a workspace can show.</summary>
    <AttributeUsage(AttributeTargets.Class)>
    Public NotInheritable Class SmartPartAttribute
        Inherits Attribute
    End Class
End Namespace

Namespace Microsoft.Practices.ObjectBuilder
    ''' <summary>Marks a property to be given a newly built object.</summary>
    <AttributeUsage(AttributeTargets.Property)>
    Public NotInheritable Class CreateNewAttribute
        Inherits Attribute
    End Class
End Namespace
