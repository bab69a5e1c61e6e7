' clsIntervention is a public class with no members.
Imports zvb
Public Class clsIntervention
End Class
