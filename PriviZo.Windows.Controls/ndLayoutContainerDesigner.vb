''' <summary>
''' Designer for ndLayoutContainer. After the base designer initializes, it treats the component as
''' an ndLayoutContainer and enables design mode on Panel1, Panel2, Panel3 and PanelStatus, so each
''' panel can be designed as its own child container.
''' </summary>
Class ndLayoutContainerDesigner
    Inherits System.Windows.Forms.Design.ParentControlDesigner

    Private m_ndLayoutContainer As ndLayoutContainer

    Overloads Overrides Sub Initialize(ByVal component As System.ComponentModel.IComponent)

        MyBase.Initialize(component)
        m_ndLayoutContainer = component

        Me.EnableDesignMode(m_ndLayoutContainer.Panel1, "Panel1")
        Me.EnableDesignMode(m_ndLayoutContainer.Panel2, "Panel2")
        Me.EnableDesignMode(m_ndLayoutContainer.Panel3, "Panel3")
        Me.EnableDesignMode(m_ndLayoutContainer.PanelStatus, "PanelStatus")
    End Sub


End Class
