''' <summary>
''' ComClass below carries the class, interface and events GUIDs. Existing COM clients bind to these
''' identifiers, so changing any of the three breaks them.
''' </summary>
<Microsoft.VisualBasic.ComClass("4d4019f7-02bf-4b49-b77c-07c9e2951eba", "9475d9ec-afe0-444f-98e8-8374e4ce3898", "161852da-d650-4cc7-9833-7ce4d326903a")> _
Public Class Address
    Implements AIOnlineOrdering.DTO.IAddress

    Public Property City As String Implements AIOnlineOrdering.DTO.IAddress.City

    Public Property Country As String Implements AIOnlineOrdering.DTO.IAddress.Country

    Public Property Postal As String Implements AIOnlineOrdering.DTO.IAddress.Postal

    Public Property State As String Implements AIOnlineOrdering.DTO.IAddress.State

    Public Property Street As String Implements AIOnlineOrdering.DTO.IAddress.Street

End Class
