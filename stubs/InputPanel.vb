' Stand-in for Microsoft.WindowsCE.Forms.InputPanel, the Pocket PC's soft keyboard. This machine
' has a real keyboard, so the panel shows nothing and takes no room: Bounds is empty.
Imports System.Drawing

Namespace Microsoft.WindowsCE.Forms
    Public Class InputPanel
        Inherits System.ComponentModel.Component

        Private m_enabled As Boolean

        Public Event EnabledChanged As EventHandler

        Public Property Enabled() As Boolean
            Get
                Return m_enabled
            End Get
            Set(ByVal value As Boolean)
                If value <> m_enabled Then
                    m_enabled = value
                    RaiseEvent EnabledChanged(Me, EventArgs.Empty)
                End If
            End Set
        End Property

        Public ReadOnly Property Bounds() As Rectangle
            Get
                Return Rectangle.Empty
            End Get
        End Property
    End Class
End Namespace
