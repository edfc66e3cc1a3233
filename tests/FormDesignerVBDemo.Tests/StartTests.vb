Imports Fenveza.Win.Designer

''' <summary>
''' Checks what a fresh main window shows and what the File, View and Window menus do before any
''' layout is edited.
''' </summary>
Public Class StartTests
    <Fact>
    Public Sub StartShowsMenusToolbarToolboxPropertiesAndStatusBar()
        Using mdi As frmMDI = StartMdi()
            Dim menus As New List(Of String)
            For Each item As MenuItem In mdi.Menu.MenuItems
                menus.Add(item.Text)
            Next
            Assert.Equal(New String() {"&File", "&Edit", "&View", "F&ormat", "&Process", "&Window", "&Help"}, menus.ToArray())
            ' The toolbox list has 45 entries, with Pointer first and PageSetupDialog at the last
            ' index, 44.
            Assert.Equal(45, mdi.m_toolBox.Items.Count)
            Assert.Equal("Pointer", mdi.m_toolBox.Items(0).Text)
            Assert.Equal("PageSetupDialog", mdi.m_toolBox.Items(44).Text)
            Assert.True(mdi.m_toolbar.Visible AndAlso mdi.m_statubar.Visible AndAlso mdi.m_PropertyWindowBg.Visible AndAlso mdi.m_toolBoxBg.Visible)
            Assert.Equal(27, mdi.m_toolbar.Buttons.Count)
        End Using
    End Sub

    <Fact>
    Public Sub FileNewNumbersEachNewWindow()
        Using mdi As frmMDI = StartMdi()
            mdi.mnuFileNew.PerformClick()
            mdi.mnuFileNew.PerformClick()
            ' Each File New takes the next untitled number. MdiChildren keeps creation order, so
            ' index 0 is the first window.
            Assert.Equal("Form Designer - <untitled 2>", mdi.ActiveMdiChild.Text)
            Assert.Equal("Form Designer - <untitled 1>", mdi.MdiChildren(0).Text)
            Assert.True(CType(mdi.ActiveMdiChild, frmDesigner).Designer.Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub ViewTogglesBarsAndBringsPanelsBack()
        Using mdi As frmMDI = StartMdi()
            mdi.mnuViewStatubar.PerformClick()
            mdi.mnuViewToolbar.PerformClick()
            ' The idle pass runs the update handlers that uncheck the View items.
            Idle()
            Assert.False(mdi.m_statubar.Visible OrElse mdi.m_toolbar.Visible OrElse mdi.mnuViewToolbar.Checked)
            ' Clearing the panels' check boxes hides the panels. The View items show them again
            ' and re-check the boxes.
            mdi.m_chkToolbox.Checked = False
            mdi.m_chkPropertyWindow.Checked = False
            Assert.False(mdi.m_toolBoxBg.Visible OrElse mdi.m_PropertyWindowBg.Visible)
            mdi.mnuViewToolbox.PerformClick()
            mdi.mnuViewPropertiesWindow.PerformClick()
            Assert.True(mdi.m_toolBoxBg.Visible AndAlso mdi.m_PropertyWindowBg.Visible AndAlso mdi.m_chkToolbox.Checked)
        End Using
    End Sub

    <Fact>
    Public Sub WindowMenuListsAndActivatesDesignerWindows()
        Using mdi As frmMDI = StartMdi()
            mdi.mnuFileNew.PerformClick()
            mdi.mnuFileNew.PerformClick()
            ' What opening the Window menu does in Mono.
            GetType(MenuItem).GetMethod("PopulateWindowMenu", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(mdi.mnuWindow, Nothing)
            Dim first As MenuItem = Nothing
            For Each item As MenuItem In mdi.mnuWindow.MenuItems
                If item.Text.EndsWith("<untitled 1>") Then first = item
            Next
            ' Clicking the entry for the first window activates it, even though the second window
            ' was created last.
            first.PerformClick()
            Assert.Equal("Form Designer - <untitled 1>", mdi.ActiveMdiChild.Text)
        End Using
    End Sub
End Class
