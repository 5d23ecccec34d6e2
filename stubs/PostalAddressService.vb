' Stand-in for the postal address-verification service, which cannot be reached from here.
' It answers from its input alone: the address in upper case with the common street words abbreviated
' as the postal service writes them, and the ZIP's first five digits; no answer without a house number
' or a five-digit ZIP.
Public Class PostalAddressService
    Private Shared ReadOnly Abbreviations As New Dictionary(Of String, String) From {
        {"STREET", "ST"}, {"AVENUE", "AVE"}, {"ROAD", "RD"}, {"DRIVE", "DR"}, {"BOULEVARD", "BLVD"}, {"LANE", "LN"},
        {"COURT", "CT"}, {"PLACE", "PL"}, {"CIRCLE", "CIR"}, {"HIGHWAY", "HWY"}, {"PARKWAY", "PKWY"}, {"TERRACE", "TER"},
        {"NORTH", "N"}, {"SOUTH", "S"}, {"EAST", "E"}, {"WEST", "W"}, {"APARTMENT", "APT"}, {"SUITE", "STE"}}

    Public Function Verify(ByVal address As UserInformation) As UserInformation
        Dim street = Standard(address.Address)
        Dim zip = Regex.Match(If(address.Zip, ""), "^\d{5}(?=$|-?\d{4}$)").Value
        If Not Regex.IsMatch(street, "^\d") OrElse zip = "" Then Return Nothing
        Return New UserInformation With {.Address = street, .ApartmentSuite = Standard(address.ApartmentSuite),
            .City = If(address.City, "").Trim().ToUpper(), .State = If(address.State, "").ToUpper(), .Zip = zip}
    End Function

    Private Shared Function Standard(ByVal text As String) As String
        Dim words = If(text, "").ToUpper().Replace(".", "").Replace(",", " ").Split(New Char() {" "c}, StringSplitOptions.RemoveEmptyEntries)
        Return String.Join(" ", words.Select(Function(word) If(Abbreviations.ContainsKey(word), Abbreviations(word), word)))
    End Function
End Class
