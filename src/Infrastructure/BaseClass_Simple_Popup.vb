Namespace Global.TALMEBEX.Infrastructure.Layout

    ''' <summary>
    ''' The simple popup form of the clinic application: the user and date of the last change, and a
    ''' status line along the bottom.
    ''' </summary>
    Public Class BaseClass_Simple_Popup
        Inherits Form

        Protected Friend lblModifiedUser As New Label With {.Name = "lblModifiedUser", .AutoSize = True}
        Protected Friend lblModifiedDate As New Label With {.Name = "lblModifiedDate", .AutoSize = True}
        Protected Friend lblBaseStatus As New Label With {.Name = "lblBaseStatus", .Dock = DockStyle.Bottom, .Height = 22,
                                                          .BorderStyle = BorderStyle.Fixed3D, .TextAlign = ContentAlignment.MiddleLeft}

        Public Sub New()
            Controls.AddRange(New System.Windows.Forms.Control() {lblModifiedUser, lblModifiedDate, lblBaseStatus})
        End Sub

    End Class

End Namespace
