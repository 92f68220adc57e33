' Declares the application-wide operations: building menus, creating and copying records, pricing,
' opening forms by id, and picking an address or stock type. Created records and new menus come
' back as Object, so callers get no compile-time type for them. Each Open function returns the
' System.Windows.Forms.Form it opened. Because the namespace is declared under Global, it sits at
' the root rather than under the project's root namespace.
Option Explicit On 
Option Strict On

Imports rentelin.melbedor.Customizing.FormCustomizing
Namespace Global.rentelin.melbedor.Customizing.Application

    Public Interface ApplicationControl

#Region "Menu"
        ''' <summary>
        ''' AddMenu and AddPopupMenu place the new entry under ParentKey. AddPopupIntoMainMenu
        ''' instead positions its entry by an integer index.
        ''' </summary>
        Function AddMenu(ByVal Key As String, ByVal Caption As String, ByVal ParentKey As String) As Object
        Function AddPopupMenu(ByVal Key As String, ByVal Caption As String, ByVal ParentKey As String) As Object
        Function AddPopupIntoMainMenu(ByVal Key As String, ByVal Caption As String, ByVal intIndex As Integer) As Object
#End Region

#Region "Lists"
#Region "Create"

        Function CreateProject() As Object
        ''' <summary>
        ''' When omitted, idProject defaults to 0 and blnNextDayBack to False. The caption, state id
        ''' and both dates are always required.
        ''' </summary>
        Function CreateJob(ByVal strCaption As String, ByVal IdJobState As Integer, ByVal StartDate As Date, ByVal EndDate As Date, Optional ByVal idProject As Integer = 0, Optional ByVal blnNextDayBack As Boolean = False) As Object
        Function CreateResourceTypeToJob(ByVal IdJob As Integer, ByVal IdResourceType As Integer, ByVal StartDate As Date, ByVal EndDate As Date) As Object
        ''' <summary>
        ''' The optional Date parameters default to Nothing, which for a Date is DateTime.MinValue
        ''' rather than a null. An implementation therefore cannot tell an omitted date from that
        ''' value.
        ''' </summary>
        Function CreateResourceFunctionAllocation(ByVal blnEdit As Boolean, ByVal idObject As Integer, ByVal idTable As Integer, ByVal enmWhatView As Integer, Optional ByVal DateStart As Date = Nothing, Optional ByVal DateEnd As Date = Nothing, Optional blnResourcePlan As Boolean = False, Optional ByVal strDistanceInAction As String = "") As Object
        Function CreatePurchaseOrder(ByVal oAddPurchaseOrderItem As Object) As Object
        Function CreateFixCost(ByVal oFixedCost As Object) As Object

        ''' <summary>
        ''' PutStockType2Job has two overloads. This one takes ids, a factor and a flag. The next
        ''' one takes objects plus blnBookBounds, which defaults to False. Overload resolution picks
        ''' between them by argument types.
        ''' </summary>
        Sub PutStockType2Job(ByVal IdStockType As Integer, ByVal Factor As Integer, ByVal IncludeReferenceStockTypes As Boolean, ByVal IdJob As Integer)
        Sub PutStockType2Job(ByVal StockType2Job As Object, ByVal Job As Object, Optional ByVal blnBookBounds As Boolean = False)
        ''' <summary>
        ''' Returns the price as a Decimal. blnSales defaults to False when omitted.
        ''' </summary>
        Function GetStockTypePrice(ByVal oStockType As Object, ByVal oJob As Object, ByVal oPriceList As Object, Optional blnSales As Boolean = False) As Decimal
        ''' <summary>
        ''' blnAutoClose defaults to False. The two mode flags must always be passed.
        ''' </summary>
        Sub CopyJob(ByVal oSrcProject As Object, ByVal oDestProject As Object, ByVal oSrcJob As Object, ByVal blnShadowMode As Boolean, ByVal blnInvoiceJobMode As Boolean, Optional ByVal blnAutoClose As Boolean = False)

#End Region

#Region "Open"

        ''' <summary>
        ''' idProject and WhatView are ByRef, so an implementation may write values back into the
        ''' caller's variables. WhatView defaults to 0, because Nothing for an Integer is zero.
        ''' intProjectEditChooser defaults to -1.
        ''' </summary>
        Function OpenProject(ByRef idProject As Integer, Optional ByRef WhatView As Integer = Nothing, Optional ByVal intProjectEditChooser As Integer = -1) As System.Windows.Forms.Form

        Function OpenJob(ByRef idJob As Integer, Optional ByRef WhatView As Integer = Nothing, Optional ByVal intProjectEditChooser As Integer = -1) As System.Windows.Forms.Form

        ''' <summary>
        ''' idJob is ByRef, so the caller's variable may be changed. The parent form is passed
        ''' alongside it.
        ''' </summary>
        Function OpenStockType2Job(ByRef idJob As Integer, ByVal oParentform As System.Windows.Forms.Form) As System.Windows.Forms.Form
        ''' <summary>
        ''' blnSave and blnModal both default to False when omitted.
        ''' </summary>
        Function OpenInvoice(ByVal idInvoice As Integer, Optional ByVal blnSave As Boolean = False, Optional ByVal blnModal As Boolean = False) As System.Windows.Forms.Form
        Function OpenService(ByVal idService As Integer) As System.Windows.Forms.Form
        Function OpenResourceTypeToJob(ByVal IdResourceFunctionAllocation As Integer, ByVal blnEdit As Boolean) As System.Windows.Forms.Form
        ''' <summary>
        ''' idAddress, idVehicle and idGenericResource are ByRef optionals that default to 0. When
        ''' the caller passes variables, any values the implementation assigns reach the caller.
        ''' blnCheckAvbl defaults to True.
        ''' </summary>
        Function OpenResource2Project(ByVal shtRessourceType As Integer, ByVal datStart As Date, ByVal datEnd As Date, Optional ByVal strWhereClause As String = "", Optional ByRef idAddress As Integer = 0, Optional ByRef idVehicle As Integer = 0, Optional ByVal blnCheckAvbl As Boolean = True, Optional ByRef idGenericResource As Integer = 0) As System.Windows.Forms.Form
        Function OpenStockTypeService(ByVal idServiceType As Integer) As System.Windows.Forms.Form
        Function OpenBGVA2Log(ByVal idBGVA2Log As Integer) As System.Windows.Forms.Form
        Function OpenContact() As System.Windows.Forms.Form
        Function OpenAddress(ByVal idAddress As Integer) As System.Windows.Forms.Form
        ''' <summary>
        ''' blnEdit and blnModal must both be supplied here, whereas OpenStockItem's blnModal is
        ''' optional and defaults to False.
        ''' </summary>
        Function OpenStockType(ByVal idStockType As Integer, ByVal blnEdit As Boolean, ByVal blnModal As Boolean) As System.Windows.Forms.Form
        Function OpenStockItem(ByVal idStockItem As Integer, Optional ByVal blnModal As Boolean = False) As System.Windows.Forms.Form
        Function OpenPurchaseOrder(ByVal IdPurchaseOrder As Integer) As System.Windows.Forms.Form


#End Region

#Region "Popup"
        ''' <summary>
        ''' Both popups return a plain Integer id rather than an object.
        ''' </summary>
        Function SelectAddress() As Integer
        Function SelectStockType() As Integer
#End Region

#End Region


#Region " Customer Information"
        ''' <summary>
        ''' The property is settable as well as readable, because it is not marked ReadOnly.
        ''' </summary>
        Property Properties() As Collection
#End Region

    End Interface 'ApplicationControl

End Namespace 'rentelin.melbedor.Customizing.Application
