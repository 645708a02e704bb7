Namespace My.Resources
    ''' <summary>The viewer's own images (My.Resources.Plus3: the "+" tab of the browser strip).</summary>
    <Global.Microsoft.VisualBasic.HideModuleName()> _
    Friend Module Resources
        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("ADwinHelp.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Plus3() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Plus3"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
