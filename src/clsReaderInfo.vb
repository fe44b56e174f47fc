''' <summary>
''' Created by each send and receive function of clsSerialUtil; none of its members is used yet.
''' </summary>
Public Class clsReaderInfo
End Class
