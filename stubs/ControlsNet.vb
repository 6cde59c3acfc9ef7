' Stand-in for the outside control library Galnelia.ControlsNet (reached as Secullum.ControlsNet too):
' the controls are plain subclasses of the WinForms controls they are, with no member of their own.
Namespace Galnelia.ControlsNet

    Public Class secBOTAO
        Inherits Button
    End Class

    Public Class secFLATBOTAO
        Inherits Button
    End Class

    Public Class secTEXT
        Inherits TextBox
    End Class

    Public Class secMASKED
        Inherits MaskedTextBox
    End Class

    Public Class secCOMBOBOX
        Inherits ComboBox
    End Class

    Public Class secPANEL
        Inherits Panel
    End Class

End Namespace
