Namespace My.Resources

    'The project's own resources (My Project/Resources.resx)
    Friend Module Resources

        Private resourceMan As Global.System.Resources.ResourceManager

        Friend ReadOnly Property ResourceManager() As Global.System.Resources.ResourceManager
            Get
                If resourceMan Is Nothing Then
                    resourceMan = New Global.System.Resources.ResourceManager("DralaBex.Resources", GetType(Resources).Assembly)
                End If
                Return resourceMan
            End Get
        End Property

        Friend ReadOnly Property Erika_Type() As Byte()
            Get
                Return CType(ResourceManager.GetObject("Erika_Type"), Byte())
            End Get
        End Property
    End Module
End Namespace
