Imports System.Runtime.Serialization.Formatters.Binary
Imports System.Xml.Schema
Imports System.Xml.Serialization

Public Class OnlineServicesDSTests

    ''' <summary>
    ''' Builds one member and one alert whose final argument, VideoURL, is Nothing. Several tests
    ''' rely on that null and on both UIDs being -1.
    ''' </summary>
    Private Shared Function NewData() As OnlineServicesDS
        Dim data As New OnlineServicesDS()
        data.Member.AddMemberRow("Anonymous", "password", "Default member", 0, #12/15/2026#, #12/15/2026#, "1.0")
        data.DC_Alert.AddDC_AlertRow(#12/15/2026#, "<p>All services run.</p>", #12/15/2026#, "Service notice", "1.0", Nothing)
        Return data
    End Function

    ' Job 11: typed tables take rows, find them by UID, raise their row events and give them up.
    <Fact>
    Public Sub MemberTableAddsFindsAndRemovesRows()
        Dim data As New OnlineServicesDS()
        Dim changed As New List(Of DataRowAction)
        ' Collects the action of each MemberRowChanged, so the test can check that adding a row
        ' raises exactly one Add.
        AddHandler data.Member.MemberRowChanged, Sub(sender, e) changed.Add(e.Action)

        Dim member As OnlineServicesDS.MemberRow = data.Member.AddMemberRow("Tester", "secret", "", 1, Date.Now, Date.Now, "1.0")
        ' The key is kept in a variable so the same UID can be looked up again after the row is
        ' removed.
        Dim uid As Integer = member.UID

        Assert.Same(member, data.Member.FindByUID(uid))
        Assert.Equal("Tester", data.Member(0).UserName)
        Assert.Equal(1, member.Permissions)
        Assert.Equal(DataRowAction.Add, Assert.Single(changed))

        data.Member.RemoveMemberRow(member)
        Assert.Equal(0, data.Member.Count)
        Assert.Null(data.Member.FindByUID(uid))
    End Sub

    <Fact>
    Public Sub UidsMadeInMemoryCountDownFromMinusOne()
        ' Each table numbers its own rows downward: the member rows get -1 and -2, and the first
        ' alert again gets -1.
        Dim data As OnlineServicesDS = NewData()
        Dim second As OnlineServicesDS.MemberRow = data.Member.AddMemberRow("Tester", "secret", "", 1, Date.Now, Date.Now, "1.0")

        Assert.Equal(-1, data.Member(0).UID)
        Assert.Equal(-2, second.UID)
        Assert.Equal(-1, data.DC_Alert(0).UID)
        Assert.Same(second, data.Member.FindByUID(-2))
        Assert.Null(data.Member.FindByUID(-3))
    End Sub

    <Fact>
    Public Sub ColumnRulesRefuseLongNamesAndMissingValues()
        Dim data As New OnlineServicesDS()

        ' A 51-character UserName is expected to break the column's length rule and raise
        ' ArgumentException.
        Assert.Throws(Of ArgumentException)(Sub() data.Member.AddMemberRow(New String("x"c, 51), "secret", "", 0, Date.Now, Date.Now, "1.0"))

        ' A row with only Title set lacks the alert's required columns, so adding it must fail and
        ' leave the table empty.
        Dim incomplete As OnlineServicesDS.DC_AlertRow = data.DC_Alert.NewDC_AlertRow()
        incomplete.Title = "No content"
        Assert.Throws(Of NoNullAllowedException)(Sub() data.DC_Alert.AddDC_AlertRow(incomplete))
        Assert.Equal(0, data.DC_Alert.Count)
    End Sub

    <Fact>
    Public Sub VideoUrlIsTheAlertsNullableColumn()
        Dim alert As OnlineServicesDS.DC_AlertRow = NewData().DC_Alert(0)

        Assert.True(alert.IsVideoURLNull())
        ' Reading a null typed column throws StrongTypingException instead of returning Nothing,
        ' so IsVideoURLNull must be checked first.
        Assert.Throws(Of StrongTypingException)(Function() alert.VideoURL)

        alert.VideoURL = "http://video.example/alert"
        Assert.False(alert.IsVideoURLNull())
        Assert.Equal("http://video.example/alert", alert.VideoURL)

        alert.SetVideoURLNull()
        Assert.True(alert.IsVideoURLNull())
    End Sub

    ' Job 12: the data set travels as XML and comes back with its typed rows.
    <Fact>
    Public Sub WriteXmlAndReadXmlBringBackTheRows()
        Dim text As New StringWriter()
        ' WriteXml leaves null columns out, so the VideoURL that NewData left null reads back as
        ' null.
        NewData().WriteXml(text)

        Dim read As New OnlineServicesDS()
        read.ReadXml(New StringReader(text.ToString()))

        Assert.Equal("Anonymous", read.Member(0).UserName)
        Assert.Equal("Service notice", read.DC_Alert(0).Title)
        Assert.True(read.DC_Alert(0).IsVideoURLNull())
    End Sub

    <Theory>
    <InlineData(SchemaSerializationMode.IncludeSchema)>
    <InlineData(SchemaSerializationMode.ExcludeSchema)>
    Public Sub BinarySerializationBringsBackTypedTablesAndRows(ByVal p_Mode As SchemaSerializationMode)
        Dim data As OnlineServicesDS = NewData()
        ' Each run serializes with the schema included or excluded; either way the copy must
        ' rebuild its typed tables and properties.
        data.SchemaSerializationMode = p_Mode
        Dim stream As New MemoryStream()
        Dim formatter As New BinaryFormatter()
        formatter.Serialize(stream, data)
        ' The stream is rewound so Deserialize reads from its start.
        stream.Position = 0

        Dim copy As OnlineServicesDS = CType(formatter.Deserialize(stream), OnlineServicesDS)

        Assert.IsType(Of OnlineServicesDS.MemberDataTable)(copy.Tables("Member"))
        ' The DC_Alert property must point at the same table object as the Tables collection.
        Assert.Same(copy.Tables("DC_Alert"), copy.DC_Alert)
        Assert.Equal("Anonymous", copy.Member.FindByUID(-1).UserName)
        Assert.Equal("<p>All services run.</p>", copy.DC_Alert(0).HTMLContent)
    End Sub

    <Fact>
    Public Sub XmlSerializerRoundTripKeepsTheRows()
        ' XmlSerializer goes through the data set's own XML reading and writing, so typed rows
        ' must survive this path as well.
        Dim serializer As New XmlSerializer(GetType(OnlineServicesDS))
        Dim text As New StringWriter()
        serializer.Serialize(text, NewData())

        Dim copy As OnlineServicesDS = CType(serializer.Deserialize(New StringReader(text.ToString())), OnlineServicesDS)

        Assert.Equal("Anonymous", copy.Member(0).UserName)
        Assert.Equal("Service notice", copy.DC_Alert(0).Title)
    End Sub

    <Fact>
    Public Sub CloneKeepsSchemaSerializationModeAndTypedTables()
        Dim data As OnlineServicesDS = NewData()
        data.SchemaSerializationMode = SchemaSerializationMode.ExcludeSchema

        ' Clone copies the schema and the serialization mode but no rows, and the tables it gives
        ' back still accept typed rows.
        Dim copy As OnlineServicesDS = CType(data.Clone(), OnlineServicesDS)

        Assert.Equal(SchemaSerializationMode.ExcludeSchema, copy.SchemaSerializationMode)
        Assert.Equal(0, copy.Member.Count)
        copy.Member.AddMemberRow("Tester", "secret", "", 1, Date.Now, Date.Now, "1.0")
        Assert.Equal(1, copy.Member.Count)
    End Sub

    <Fact>
    Public Sub GetTypedDataSetSchemaAddsTheSchemaOnlyOnce()
        Dim schemas As New XmlSchemaSet()

        Dim type As XmlSchemaComplexType = OnlineServicesDS.GetTypedDataSetSchema(schemas)
        ' The second call finds the schema already in the set and must not add it again.
        OnlineServicesDS.GetTypedDataSetSchema(schemas)

        Assert.Equal(1, schemas.Count)
        Assert.Equal("http://Ixretix.OnlineServices.DAL/OnlineServicesDS.xsd", CType(CType(type.Particle, XmlSchemaSequence).Items(0), XmlSchemaAny).Namespace)
    End Sub
End Class
