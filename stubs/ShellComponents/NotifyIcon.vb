' Stand-in for the outside ShellComponents library, which no package registry serves: only the
' members that PCONFIG calls, handed on to System.Windows.Forms.NotifyIcon. Every call runs on the
' thread that made the icon, as Mono shows balloons only there.
Namespace ShellComponents

    Public Class NotifyIcon
        Implements IDisposable

        Public Enum EBalloonIcon
            Info = ToolTipIcon.Info
            Warning = ToolTipIcon.Warning
        End Enum

        Public Event MouseUp As MouseEventHandler

        Private ReadOnly niIcon As New System.Windows.Forms.NotifyIcon
        Private ReadOnly ctlOwner As New Control

        Public Sub New()
            ' Reading Handle creates the window that binds ctlOwner to this thread.
            Dim hOwner As IntPtr = ctlOwner.Handle
            AddHandler niIcon.MouseUp, Sub(sender, e) RaiseEvent MouseUp(Me, e)
        End Sub

        ' Runs the call at once on the icon's own thread, else queues it there.
        Private Sub RunOnOwner(ByVal action As MethodInvoker)
            If ctlOwner.InvokeRequired Then ctlOwner.BeginInvoke(action) Else action()
        End Sub

        Public Sub ShowBalloon(ByVal icon As EBalloonIcon, ByVal text As String, ByVal title As String, ByVal timeout As Integer)
            RunOnOwner(Sub() niIcon.ShowBalloonTip(timeout, title, text, CType(icon, ToolTipIcon)))
        End Sub

        Public WriteOnly Property Icon As System.Drawing.Icon
            Set(ByVal value As System.Drawing.Icon)
                RunOnOwner(Sub() niIcon.Icon = value)
            End Set
        End Property

        ' WinForms refuses a tooltip of more than 63 characters, so a longer one is cut.
        Public WriteOnly Property Text As String
            Set(ByVal value As String)
                If value IsNot Nothing AndAlso value.Length > 63 Then value = value.Substring(0, 63)
                RunOnOwner(Sub() niIcon.Text = value)
            End Set
        End Property

        Public WriteOnly Property Visible As Boolean
            Set(ByVal value As Boolean)
                RunOnOwner(Sub() niIcon.Visible = value)
            End Set
        End Property

        Public WriteOnly Property ContextMenu As ContextMenu
            Set(ByVal value As ContextMenu)
                RunOnOwner(Sub() niIcon.ContextMenu = value)
            End Set
        End Property

        Public Sub Dispose() Implements IDisposable.Dispose
            niIcon.Dispose()
            ctlOwner.Dispose()
        End Sub

    End Class

End Namespace
