''' <summary>
''' Shared state of the CAN bootloader: True while it is flashing a controller, so the other
''' windows leave the controller alone.
''' </summary>
Public Class BootLoaderHelper
    Public Shared BootloaderLive As Boolean
End Class
