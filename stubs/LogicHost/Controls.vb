' Stand-in for the host's UI controls: the WinForms controls that they extend, made in a
' designer's component container.

Namespace Logic.NET.UI.Controls

    Public Class ucTableLayoutPanel
        Inherits TableLayoutPanel

        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            container.Add(Me)
        End Sub
    End Class

    Public Class ucLogicCombo
        Inherits ComboBox

        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            container.Add(Me)
        End Sub

        Public Property ListIndex As Integer
            Get
                Return SelectedIndex
            End Get
            Set(ByVal value As Integer)
                SelectedIndex = value
            End Set
        End Property
    End Class

End Namespace
