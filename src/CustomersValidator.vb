' Collects one customer's fields through setter calls, made in any order, into a single Customer,
' and Validate returns that object as it was set. String fields that are never set stay Nothing,
' and Credit and Debit stay False.
Imports ConversionStorage.Domain

''' <summary>
''' Gathers one customer's fields, already cleaned by the caller, and Validate returns the Customer
''' to store. ExternalID is the customer code that GetCustomerIDByCode later matches.
''' </summary>
Public Class CustomersValidator
    ''' <summary>
    ''' Created with the validator and never replaced, so each validator builds exactly one
    ''' customer, and each customer needs a new validator.
    ''' </summary>
    Private ReadOnly customer As New Customer

    Public Sub setName(ByVal Name As String)
        customer.Name = Name
    End Sub
    Public Sub setAddress1(ByVal Address1 As String)
        customer.Address1 = Address1
    End Sub
    Public Sub setAddress2(ByVal Address2 As String)
        customer.Address2 = Address2
    End Sub
    Public Sub setCity(ByVal City As String)
        customer.City = City
    End Sub
    Public Sub setState(ByVal State As String)
        customer.State = State
    End Sub
    Public Sub setZip(ByVal Zip As String)
        customer.Zip = Zip
    End Sub
    Public Sub setPhone(ByVal Phone As String)
        customer.Phone = Phone
    End Sub
    Public Sub setFax(ByVal Fax As String)
        customer.Fax = Fax
    End Sub
    Public Sub setEMail(ByVal EMail As String)
        customer.EMail = EMail
    End Sub
    Public Sub setContact(ByVal Contact As String)
        customer.Contact = Contact
    End Sub
    Public Sub setCredit(ByVal Credit As Boolean)
        customer.Credit = Credit
    End Sub
    Public Sub setDebit(ByVal Debit As Boolean)
        customer.Debit = Debit
    End Sub
    Public Sub setExternalID(ByVal ExternalID As String)
        customer.ExternalID = ExternalID
    End Sub

    ''' <summary>
    ''' Returns the held instance itself, so a setter called after Validate still changes the
    ''' Customer already returned, and repeated calls return the same object.
    ''' </summary>
    Public Function Validate() As Customer
        Return customer
    End Function
End Class
