''' <summary>
''' The data contracts shared with the AIOnlineOrdering framework and its providers. They stay in
''' this assembly because IInventory names the COM types InventoryItem.ePartStatus and ExportItems.
''' </summary>
Namespace Global.AIOnlineOrdering.DTO

    Public Interface IAddress
        Property City As String
        Property Country As String
        Property Postal As String
        Property State As String
        Property Street As String
    End Interface

    ''' <summary>
    ''' GetShopInfo's cached object is set on every order, validation and stock check the HUB sends.
    ''' </summary>
    Public Interface IShopInfo
        Property Address As IAddress
        Property CompanyName As String
        Property Email As String
        Property Fax As String
        Property FirstName As String
        Property LastName As String
        Property MiddleInital As String
        Property Phone As String
    End Interface

    ''' <summary>
    ''' Year is text, not a number. Data holds any further name/value pairs.
    ''' </summary>
    Public Interface IVehicle
        Property AAIA As String
        Property ACES As String
        Property Data As Dictionary(Of String, String)
        Property Engine As String
        Property Make As String
        Property Model As String
        Property VIN As String
        Property Year As String
        Property YMMENO As String
    End Interface

    Public Interface ILocation
        Property ID As String
        Property Name As String
        Property QTYAvaiable As String
        Property miscid As String
        Property RefROItemId As String
    End Interface

    ''' <summary>
    ''' CopyProperties copies all eight of these into each LabourItem. A property added here must
    ''' also be implemented by LabourItem, and is then copied with no other change.
    ''' </summary>
    Public Interface ILabour
        Property Description As String
        Property Hours As String
        Property Price As String
        Property miscid As String
        Property RefROItemId As String
        Property SalesClass As String
        Property Qty As String
        Property Skill As String
    End Interface

    ''' <summary>
    ''' Quantities, prices and costs are all strings, and nothing shown parses them.
    ''' </summary>
    Public Interface IInventory
        Property InventoryId As String
        Property SalesClass As String
        Property MyQoh As String
        Property CustomerPrice As String
        Property Margins As String
        ''' <summary>
        ''' The COM enum is used, so the value copies with no conversion.
        ''' </summary>
        Property Status As Global.AIOICOM_REF.InventoryItem.ePartStatus
        Property LastCost As String
        Property LastList As String
        Property CoreCost As String
        Property miscid As String
        ''' <summary>
        ''' Alternates appear twice: here as ExportItems and below as a List. Copying takes both as
        ''' they are and converts neither into the other.
        ''' </summary>
        Property AlternatePartsCOM As Global.AIOICOM_REF.ExportItems
        Property Description As String
        Property Manufacturer As String
        Property ManufacturerLineCode As String
        Property PartNumber As String
        Property UnitCore As String
        Property UnitCost As String
        Property UnitList As String
        Property AlternateParts As List(Of IInventory)
        Property Message As String
        Property QuantityRequested As String
        Property AlternateLocations As List(Of ILocation)
        Property ConfirmationNumber As String
        Property Location As ILocation
        Property RefROItemId As String
    End Interface

End Namespace
