''' <summary>
''' Lists the customer and terms-acceptance fields of an order form and answers whether each one
''' must be filled in.
''' </summary>
Public Class MandatoryFields
    Public Enum MandatoryField
        CustomerNumber = 1
        CustomerCompany = 2
        CustomerFirstname = 3
        CustomerSurname = 4
        CustomerStreet = 5
        CustomerPostcode = 6
        CustomerCity = 7
        CustomerCountry = 8
        CustomerPhone = 9
        CustomerEMail = 10
        AGBAccept = 11

        ' Names the shop client (part 032) uses.
        CustomerCode = CustomerNumber
        ''' <summary>
        ''' Each alias takes the same numeric value as its original, so Name1 equals CustomerCompany
        ''' (2) and compares, converts and stores identically.
        ''' </summary>
        Name1 = CustomerCompany
        FirstName = CustomerFirstname
        LastName = CustomerSurname
        Street = CustomerStreet
        Zip = CustomerPostcode
        City = CustomerCity
        Country = CustomerCountry
        Phone = CustomerPhone
        Mail = CustomerEMail
    End Enum

    ''' <summary>
    ''' The aliases share values, so IsMandatoryField(FirstName) matches the CustomerFirstname case.
    ''' Every defined value 1 to 11 returns True; any other value, such as CType(0, MandatoryField),
    ''' matches no case and returns the default False.
    ''' </summary>
    Public Shared Function IsMandatoryField(ByVal field As MandatoryField) As Boolean
        Select Case field
            Case MandatoryField.CustomerNumber
                Return True
            Case MandatoryField.CustomerCompany
                Return True
            Case MandatoryField.CustomerFirstname
                Return True
            Case MandatoryField.CustomerSurname
                Return True
            Case MandatoryField.CustomerStreet
                Return True
            Case MandatoryField.CustomerPostcode
                Return True
            Case MandatoryField.CustomerCity
                Return True
            Case MandatoryField.CustomerCountry
                Return True
            Case MandatoryField.CustomerPhone
                Return True
            Case MandatoryField.CustomerEMail
                Return True
            Case MandatoryField.AGBAccept
                Return True
        End Select


    End Function
End Class
