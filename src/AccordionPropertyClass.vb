Imports LMHypKernelWrp10

''' <summary>
''' The accordion's properties as the host shows them in its property grid.
''' </summary>
Public Class AccordionPropertyClass
    Private m_acc As OBJAccordion

    Public Sub New(ByVal obj As CLMObject, ByVal acc As OBJAccordion)
        m_acc = acc
    End Sub

    ''' <summary>
    ''' When set, every section is closed when the page opens.
    ''' </summary>
    Public Property CollapsedAtStart As Boolean
        Get
            Return m_acc.m_CollapsedAtStart
        End Get
        Set(ByVal value As Boolean)
            m_acc.m_CollapsedAtStart = value
        End Set
    End Property
End Class
