''' <summary>
''' A progress bar that fills from the bottom up, for the narrow palette.
''' </summary>
Public Class MyVerticalProgressBar
    Inherits ProgressBar

    Protected Overrides ReadOnly Property CreateParams As CreateParams
        Get
            Dim cp As CreateParams = MyBase.CreateParams
            ' PBS_VERTICAL
            cp.Style = cp.Style Or &H4
            Return cp
        End Get
    End Property
End Class
