' Stand-in for Microsoft.WindowsCE.Forms.InputPanel, the soft input panel (SIP) of a Windows
' Mobile handheld. There is no such device here: the panel only keeps its Enabled state.
Namespace Microsoft.WindowsCE.Forms
    Public Class InputPanel
        Inherits System.ComponentModel.Component

        Private m_Enabled As Boolean

        Public Sub New(ByVal container As System.ComponentModel.IContainer)
            container.Add(Me)
        End Sub

        ''' <summary>True while the soft keyboard would be shown.</summary>
        Public Property Enabled() As Boolean
            Get
                Return m_Enabled
            End Get
            Set(ByVal value As Boolean)
                m_Enabled = value
            End Set
        End Property
    End Class
End Namespace
