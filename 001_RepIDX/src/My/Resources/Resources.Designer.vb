Namespace My.Resources

    ''' <summary>
    ''' The images of RepIDX's screen, from RepIDX.Resources.
    ''' </summary>
    Friend Module Resources

        Private ReadOnly m_recursos As New Global.System.Resources.ResourceManager("RepIDX.Resources", GetType(Resources).Assembly)

        Friend ReadOnly Property iEQUIPS() As System.Drawing.Bitmap
            Get
                Return CType(m_recursos.GetObject("iEQUIPS"), System.Drawing.Bitmap)
            End Get
        End Property

    End Module

End Namespace
