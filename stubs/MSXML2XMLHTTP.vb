' Stand-in for the COM object MSXML2.XMLHTTP.6.0 (Microsoft Core XML Services), which does not exist
' without COM. Form1_Load only creates it to see that MSXML is installed, so it holds no members.
<System.Runtime.InteropServices.ProgId("MSXML2.XMLHTTP.6.0")>
Public Class MSXML2XMLHTTP
End Class
