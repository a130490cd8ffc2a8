''' <summary>
''' Declares a public class with no members, so it holds no state and has no behavior.
''' </summary>
Public Class CCaputureImage

End Class
