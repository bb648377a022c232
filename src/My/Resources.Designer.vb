Option Strict On
Option Explicit On

Namespace My.Resources

    '''<summary>
    '''  The project's resources, read from My/Resources.resx.
    '''</summary>
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("Eldelin.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Folder_Open() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Folder_Open"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
