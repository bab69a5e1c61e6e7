' clsLiquid is a friend class with no members.
Imports zvb
Imports zvb.ioReadWrite

Imports DaltaNor.clsUSB
Friend Class clsLiquid
End Class
