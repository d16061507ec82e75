' Stand-in for the engineering-data server: the start (stubs/SPFStart) is part of the stand-in and
' uses its Friend members (the requests the server sends itself, the number of a server error).
<Assembly: System.Runtime.CompilerServices.InternalsVisibleTo("SPFStart")>
