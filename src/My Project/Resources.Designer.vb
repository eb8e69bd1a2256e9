Namespace My.Resources

    ''' <summary>
    ''' The project's resources, read from My Project/Resources.resx.
    ''' </summary>
    Friend Module Resources

        Friend ReadOnly Property _1295675946_restricted_manager() As System.Drawing.Bitmap
            Get
                Dim manager As New Global.System.Resources.ResourceManager("WindowsApplication1.Resources", GetType(Resources).Assembly)
                Return CType(manager.GetObject("1295675946_restricted_manager"), System.Drawing.Bitmap)
            End Get
        End Property
    End Module
End Namespace
