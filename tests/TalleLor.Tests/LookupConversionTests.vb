''' <summary>
''' The steps that copy customers, users and the lookup lists from the source into the destination.
''' </summary>
Public Class LookupConversionTests

    <Fact>
    Public Sub ActiveAddressBookAndHouseAccountRowsBecomeCustomers()
        Using run As New ConversionRun
            ' A 55-character name is cut to 50 characters and the cut is logged.
            Dim longName As String = New String("N"c, 55)
            ' The ? takes the long name. The inactive row TA3 is not converted, and ABBREVIATION
            ' becomes ExternalID. The spelled-out state "Texas" is cut to TE and logged.
            run.Execute("source", "INSERT INTO ADDRESSBOOK (NAME, ADDRESS1, CITY, STATE, POSTALCODE, ABBREVIATION, ACTIVE) VALUES " &
                        "(?, '1 Oak St', 'Austin', 'TX', '78701', 'TA1', 1), ('O''Neil Title', '2 Elm St', 'Dallas', 'Texas', '75201', 'TA2', 1), ('Closed Co', '', '', 'TX', '', 'TA3', 0)", longName)
            ' House accounts follow the address book rows, with ID as ExternalID. PREPAY 1 gives
            ' Debit 1 and Credit 0, while PREPAY 0 or NULL gives Credit 1 and Debit 0. Address
            ' book rows get 0 for both.
            run.Execute("source", "INSERT INTO HOUSEACCOUNT (ID, NAME, STATE, PREPAY, CREDITLIMIT, PHONENUMBER, EMAIL, ACTIVE) VALUES " &
                        "('H1', 'Prepaid Bank', 'TX', 1, 100, '555-0100', 'bank@example.com', 1), ('H2', 'Billed Firm', 'TX', 0, 0, '555-0101', '', 1), " &
                        "('H3', 'Unflagged Firm', 'Texas', NULL, NULL, NULL, NULL, 1)")

            run.Convert(run.Form.chkCust)

            Assert.Equal({longName.Substring(0, 50) & "|TX|0|0|TA1", "O'Neil Title|TE|0|0|TA2", "Prepaid Bank|TX|0|1|H1", "Billed Firm|TX|1|0|H2", "Unflagged Firm|TE|1|0|H3"},
                         run.Rows("destination", "SELECT Name, State, Credit, Debit, ExternalID FROM Customers ORDER BY CustomerID"))
            Assert.Contains("Truncating customer name: " & longName, run.Log)
            Assert.Contains("Truncating State for customer O'Neil Title", run.Log)
            Assert.Contains("Truncating State for customer Unflagged Firm", run.Log)
        End Using
    End Sub

    <Fact>
    Public Sub SourceUsersBecomeUsers()
        Using run As New ConversionRun
            ' The 23-character user name is cut to 20 characters. Both users get CashdrawerID 1,
            ' and Active comes from the last column.
            run.Execute("source", "INSERT INTO XUSER VALUES ('clerk', 'Mary Clerk', 'pw1', 1), ('a.very.long.user.name.x', 'Al Long', 'pw2', 0)")

            run.Convert(run.Form.chkUsers)

            Assert.Equal({"clerk|Mary Clerk|1|1", "a.very.long.user.nam|Al Long|1|0"},
                         run.Rows("destination", "SELECT UserName, FullName, CashdrawerID, Active FROM Users ORDER BY UserID"))
            Assert.Contains("Truncating user name :a.very.long.user.name.x", run.Log)
        End Using
    End Sub

    <Fact>
    Public Sub SubdivisionLookupBecomesSubdivisions()
        Using run As New ConversionRun
            ' The lookup XML is read from a source setting. LookupText becomes SubdivisionName,
            ' and LookupCode becomes SubCode, cut to 10 characters (RIVERBEND01 becomes
            ' RIVERBEND0) and logged.
            run.AddSetting("empire.xml.lookup.legal.SubdivisionCode", "<lookups>" &
                           "<LookupObject><LookupCode>OAK</LookupCode><LookupText>Oak Hills</LookupText></LookupObject>" &
                           "<LookupObject><LookupCode>RIVERBEND01</LookupCode><LookupText>River Bend</LookupText></LookupObject></lookups>")

            run.Convert(run.Form.chkSubdiv)

            Assert.Equal({"Oak Hills|OAK", "River Bend|RIVERBEND0"}, run.Rows("destination", "SELECT SubdivisionName, SubCode FROM Subdivisions ORDER BY SubdivisionID"))
            Assert.Contains("Truncating SubCode for Subdivision River Bend", run.Log)
        End Using
    End Sub

    <Fact>
    Public Sub PartyLookupBecomesPartyLookups()
        Using run As New ConversionRun
            ' Codes and texts this short are copied as they are, in document order.
            run.AddSetting("empire.xml.lookup.party.PartyName", "<lookups>" &
                           "<LookupObject><LookupCode>CITY</LookupCode><LookupText>City of Austin</LookupText></LookupObject>" &
                           "<LookupObject><LookupCode>STATE</LookupCode><LookupText>State of Texas</LookupText></LookupObject></lookups>")

            run.Convert(run.Form.chkPartyLookup)

            Assert.Equal({"CITY|City of Austin", "STATE|State of Texas"}, run.Rows("destination", "SELECT Code, Name FROM PartyLookups ORDER BY PartyLookupID"))
        End Using
    End Sub

    <Fact>
    Public Sub GeneralRecordingAndMinuteSubtypesBecomeInstruments()
        Using run As New ConversionRun
            Dim longName As String = New String("D"c, 52)
            ' Subtypes from both doctype settings become instruments, GeneralRecordings first.
            ' General codes keep up to 15 characters (RELEASEOFLIEN123 becomes RELEASEOFLIEN12),
            ' while MINUTES codes keep 10 (RESOLUTION1 becomes RESOLUTION). Descriptions over 50
            ' characters are cut, and every cut is logged.
            run.AddSetting("empire.idoc.doctype.GeneralRecordings", "<doctype><subDocTypes>" &
                           "<subtype><abbreviation>DEED</abbreviation><description>Warranty Deed</description></subtype>" &
                           "<subtype><abbreviation>RELEASEOFLIEN123</abbreviation><description>Release of Lien</description></subtype></subDocTypes></doctype>")
            run.AddSetting("empire.idoc.doctype.MINUTES", "<doctype><subDocTypes>" &
                           "<subtype><abbreviation>ORD</abbreviation><description>" & longName & "</description></subtype>" &
                           "<subtype><abbreviation>RESOLUTION1</abbreviation><description>Resolution</description></subtype></subDocTypes></doctype>")

            run.Convert(run.Form.chkInst)

            Assert.Equal({"DEED|Warranty Deed", "RELEASEOFLIEN12|Release of Lien", "ORD|" & longName.Substring(0, 50), "RESOLUTION|Resolution"},
                         run.Rows("destination", "SELECT Code, Name FROM Instruments ORDER BY InstrumentID"))
            Assert.Contains("Truncating code for instrument Release of Lien: RELEASEOFLIEN123", run.Log)
            Assert.Contains("Truncating instrument " & longName, run.Log)
            Assert.Contains("Truncating code for instrument Resolution: RESOLUTION1", run.Log)
        End Using
    End Sub

End Class
