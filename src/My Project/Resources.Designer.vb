Namespace My.Resources

    <Global.System.Runtime.CompilerServices.CompilerGeneratedAttribute(), _
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()> _
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("belviTor.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property folderopen() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("folderopen"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tekst() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tekst"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property tekst_ana() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("tekst_ana"), System.Drawing.Bitmap)
            End Get
        End Property

        Friend ReadOnly Property info_32_32bit() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("info_32_32bit"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
