'The strongly typed access to My Project\Resources.resx, as Visual Studio would generate it.
Namespace My.Resources

    <Global.Microsoft.VisualBasic.HideModuleName()>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("DorraLin.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property HourGlass() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("HourGlass"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
