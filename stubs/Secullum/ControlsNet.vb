' Stand-in for the maker's Secullum.ControlsNet controls: each is the WinForms control it looks like.
Namespace ControlsNet

    Public Class secBOTAO
        Inherits Button
    End Class

    Public Class secFLATBOTAO
        Inherits Button
    End Class

    Public Class secPANEL
        Inherits Panel
    End Class

    Public Class secTEXT
        Inherits TextBox
    End Class

End Namespace
