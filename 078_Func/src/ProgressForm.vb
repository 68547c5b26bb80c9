''' <summary>
''' ProgressFormClass shows it, drives prgTip from 0 to 100, and closes it.
''' </summary>
Public Class ProgressForm


End Class
