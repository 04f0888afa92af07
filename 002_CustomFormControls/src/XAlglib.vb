''' <summary>
''' XAlglib is the name some parts use for the ALGLIB class: it is that class (the stand-in in
''' stubs/alglib) under a second name, so XAlglib.minlmcreatev, XAlglib.minlmstate, ... and
''' Imports CustomFormControls.XAlglib all reach the same members as alglib.
''' </summary>
Public Class XAlglib
    Inherits Global.alglib
End Class
