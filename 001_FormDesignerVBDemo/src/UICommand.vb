' Ties one command key to an optional menu item and an optional toolbar button, so that clicking
' either control raises OnExecute with this command. Setting Enabled or Checked copies the new
' state to whichever controls exist. The constructor subscribes the given handlers to OnExecute
' and OnUpdate, and ProcessUpdates raises OnUpdate so that a subscriber can refresh the state.
Imports System
Imports System.Windows.Forms

Public Class UICommand
    Private m_commandKey As String
    Private m_bChecked As Boolean
    Private m_bEnabled As Boolean
    ''' <summary>
    ''' Either control may be Nothing, so every use checks for it first.
    ''' </summary>
    Private m_menuItem As MenuItem
    Private m_tbButton As ToolBarButton

    Public Delegate Sub ExecuteHandler(cmd As UICommand)
    Public Delegate Sub UpdateHandler(cmd As UICommand)

    Public Event OnExecute As ExecuteHandler
    Public Event OnUpdate As UpdateHandler

    Public ReadOnly Property CommandKey() As String
        Get
            Return m_commandKey
        End Get
    End Property

    Public Property Enabled() As Boolean
        Get
            Return m_bEnabled
        End Get
        Set(ByVal Value As Boolean)
            m_bEnabled = Value
            If Not m_menuItem Is Nothing Then
                m_menuItem.Enabled = m_bEnabled
            End If
            If Not m_tbButton Is Nothing Then
                m_tbButton.Enabled = m_bEnabled
            End If
        End Set
    End Property

    Public Property Checked() As Boolean
        Get
            Return m_bChecked
        End Get
        Set(ByVal Value As Boolean)
            m_bChecked = Value
            If Not m_menuItem Is Nothing Then
                m_menuItem.Checked = m_bChecked
            End If
            If Not m_tbButton Is Nothing Then
                ' Pushed is mirrored only for toggle-style buttons; other button styles show no
                ' checked state.
                If m_tbButton.Style = ToolBarButtonStyle.ToggleButton Then
                    m_tbButton.Pushed = m_bChecked
                End If
            End If
        End Set
    End Property

    Sub New(commandKey As String, menuItem As MenuItem, tbButton As ToolBarButton, handlerExecute As ExecuteHandler, handlerUpdate As UpdateHandler)
        m_commandKey = commandKey

        m_menuItem = menuItem
        If Not m_menuItem Is Nothing Then
            AddHandler m_menuItem.Click, New System.EventHandler(AddressOf menuItem_Click)
        End If

        m_tbButton = tbButton
        If Not m_tbButton Is Nothing Then
            ' The toolbar's ButtonClick fires for every button on it, so toolbar_ButtonClick
            ' filters by button. The button must already be on a toolbar, because Parent is
            ' dereferenced here.
            AddHandler m_tbButton.Parent.ButtonClick, New System.Windows.Forms.ToolBarButtonClickEventHandler(AddressOf toolbar_ButtonClick)
        End If

        If Not handlerExecute Is Nothing Then
            AddHandler OnExecute, handlerExecute
        End If
        If Not handlerUpdate Is Nothing Then
            AddHandler OnUpdate, handlerUpdate
        End If
    End Sub

    ''' <summary>
    ''' When no OnUpdate handler is subscribed, RaiseEvent does nothing.
    ''' </summary>
    Friend Sub ProcessUpdates()
        RaiseEvent OnUpdate(Me)
    End Sub

    Private Sub menuItem_Click(sender As Object, e As EventArgs)
        RaiseEvent OnExecute(Me)
    End Sub

    Private Sub toolbar_ButtonClick(ByVal sender As Object, ByVal e As System.Windows.Forms.ToolBarButtonClickEventArgs)
        ' This reference comparison ignores clicks on the toolbar's other buttons.
        If e.Button Is m_tbButton Then
            RaiseEvent OnExecute(Me)
        End If
    End Sub
End Class
