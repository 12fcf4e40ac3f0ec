Namespace Global.TALMEBEX.Infrastructure.Control

    ''' <summary>The type of the values a WICComboBox holds.</summary>
    Public Enum AcceptedType
        [Short]
        Guid
    End Enum

    ''' <summary>
    ''' A combo box of the clinic application for code lists: MyList holds every entry, MyActiveList
    ''' the entries to choose from.
    ''' </summary>
    Public Class WICComboBox
        Inherits ComboBox

        Private _myActiveList As IList

        Public Property AllowNull As Boolean
        Public Property [ReadOnly] As Boolean
        Public Property Type As AcceptedType
        Public Property MyList As IList

        ''' <summary>
        ''' Shows the list after a blank first entry (an item whose DisplayMember is empty), so that
        ''' index 0 means nothing chosen, bound through the DisplayMember and ValueMember already set.
        ''' </summary>
        Public Property MyActiveList As IList
            Get
                Return _myActiveList
            End Get
            Set(value As IList)
                _myActiveList = value
                If value IsNot Nothing Then
                    Dim entries As IList = CType(Activator.CreateInstance(value.GetType()), IList)
                    Dim blank As Object = Activator.CreateInstance(value.GetType().GetGenericArguments()(0))
                    Dim display As ComponentModel.PropertyDescriptor = ComponentModel.TypeDescriptor.GetProperties(blank).Find(DisplayMember, False)
                    If display IsNot Nothing Then display.SetValue(blank, String.Empty)
                    entries.Add(blank)
                    For Each entry As Object In value
                        entries.Add(entry)
                    Next
                    DataSource = entries
                End If
            End Set
        End Property

    End Class

    ''' <summary>Extends the controls of a form: which labels mark a required field.</summary>
    Public Class WICExtender
        Inherits System.ComponentModel.Component

        Public Sub New(container As System.ComponentModel.IContainer)
            container.Add(Me)
        End Sub

        ''' <summary>The extender resizes no control, so there is nothing to keep from resizing.</summary>
        Public Sub SetNeverResize(control As System.Windows.Forms.Control, neverResize As Boolean)
        End Sub

        ''' <summary>Shows the label of a required field in bold.</summary>
        Public Sub SetRequired(control As System.Windows.Forms.Control, required As Boolean)
            If control.Font.Bold <> required Then
                control.Font = New Font(control.Font, If(required, FontStyle.Bold, FontStyle.Regular))
            End If
        End Sub

    End Class

End Namespace
