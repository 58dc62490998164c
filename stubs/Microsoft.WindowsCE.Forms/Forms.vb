' Stand-in for Microsoft.WindowsCE.Forms, the Windows Mobile device assembly, which is not to be
' had off the device. It holds only the members youtubeplay uses.

''' <summary>The soft input panel; Enabled shows or hides it on the device.</summary>
Public Class InputPanel
    Public Property Enabled As Boolean
End Class

''' <summary>The device's screen settings.</summary>
Public NotInheritable Class SystemSettings
    ''' <summary>Read and set as on the device; starts upright.</summary>
    Public Shared Property ScreenOrientation As ScreenOrientation = ScreenOrientation.Angle0
End Class

Public Enum ScreenOrientation
    Angle0 = 0
    Angle90 = 90
    Angle180 = 180
    Angle270 = 270
End Enum
