''' <summary>
''' Flags shared by the library's forms.
''' </summary>
Public Module ModAll

    ''' <summary>
    ''' True until FrmFineBackUpCheck is closed with its check box ticked.
    ''' </summary>
    Public FineBackUpReCheck As Boolean = True

End Module
