''' <summary>
''' Declares four enumerations: email format, message instance, message type and message contact
''' type; only the last two give their members explicit numeric values.
''' </summary>
Public Enum EmailMessageFormat
    Plain
    HTML
End Enum

''' <summary>
''' Members take implicit values from zero in declaration order, so inserting or reordering entries
''' shifts the numbers of all later members.
''' </summary>
Public Enum MessageInstance
    Inventory
    Customer
    Enquiry
    SalesOrder
    WorksOrder
    Supplier
    PurchaseOrder
    PurchaseEnquiry
    PIMatch
    Delivery
    Invoice
    ProformaInvoice
    ContractReview
    NonConformance
    SupplierReturn
    Calibration
    Employee
    Project
    WorkCentre
    OrderContact
    EnquiryContractReview
    Forecast
End Enum

''' <summary>
''' Values step by ten, so Note is 30 and new members can fit between existing ones without
''' renumbering.
''' </summary>
Public Enum MessageType
    [Email] = 10
    InstantMessage = 20
    Note = 30
    Reminder = 40
End Enum

Public Enum MessageContactType
    Customer = 10
    Supplier = 20
    None = 30
End Enum
