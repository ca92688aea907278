''' <summary>
''' Values shared by the forms: the screen height that centres the loading form, and the view of
''' the tips that the list and the reader show.
''' </summary>
Module PubClass
    Public ScreenHeight As Integer
    Public DV As DataView
End Module
