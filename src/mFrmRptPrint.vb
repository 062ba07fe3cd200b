''' <summary>
''' The report form of F5-F7. The program sets those keys off in Shown, so no user reaches it; the
''' class is only what its callers name.
''' </summary>
Public Class mFrmRptPrint
    Inherits Form
End Class
