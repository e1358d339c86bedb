Namespace Controlli

    ''' <summary>
    ''' NumericUpDown usato dalle finestre delle opzioni; non aggiunge nulla alla classe base.
    ''' </summary>
    Public Class NumericUpDownEx
        Inherits NumericUpDown
    End Class

End Namespace
