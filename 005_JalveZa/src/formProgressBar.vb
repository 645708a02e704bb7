Partial Friend Class formProgressBar

    ''' <summary>
    ''' Only after InitializeComponent do the progress bar and the fixed, non-closable frame exist.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Der Aufruf ist für den Windows Form-Designer erforderlich.
        InitializeComponent()

    End Sub

End Class
