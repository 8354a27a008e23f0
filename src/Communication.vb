''' <summary>
''' Created by the proxy dialog's Create Proxy button, which calls none of its members.
''' </summary>
Public Class Communication

End Class
