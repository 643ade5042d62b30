Partial Public Class Widget_Library
    ' Row names of the property list: the widget's XML attributes (as wc.toXML writes them) and the
    ' values of its graph. FONT, COLOR, IMAGEFILE and TYPE also name the editor a row opens.
    Private Const TAGNAME As String = "name", ASPECT As String = "aspect", FONT As String = "font", COLOR As String = "Color"
    Private Const BGND As String = "bgnd", PART As String = "part", IMAGEFILE As String = "imagefile", [TYPE] As String = "type"
    Private Const GRNAME As String = "graph", VSTR As String = "view", TRACES As String = "traces", TIME As String = "time"
    Private Const TIMEOFF As String = "timeoff", cursS As String = "cursors"
    ' File of a new screen: its tab is named after the file name without its first character.
    Private Const TAB As String = "x{0}.xvp"
End Class
