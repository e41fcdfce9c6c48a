Namespace My.Resources

    '''<summary>
    '''  A strongly-typed resource class, for looking up the icons and images of Source.resx.
    '''</summary>
    <Global.System.Diagnostics.DebuggerNonUserCodeAttribute(),
     Global.Microsoft.VisualBasic.HideModuleNameAttribute()>
    Friend Module Source

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If Object.ReferenceEquals(resourceMan, Nothing) Then
                    resourceMan = New Global.System.Resources.ResourceManager("DSS.Source", GetType(Source).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property White() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("White"), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Green() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Green"), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Yellow() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Yellow"), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Red() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Red"), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Pdd86_2() As System.Drawing.Icon
            Get
                Return CType(ResourceManager.GetObject("Pdd86_2"), System.Drawing.Icon)
            End Get
        End Property

        Friend ReadOnly Property Pdd86_21() As System.Drawing.Bitmap
            Get
                Return CType(ResourceManager.GetObject("Pdd86_21"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
