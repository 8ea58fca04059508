Namespace SOLROTIATools.Tablescheck
    ''' <summary>
    ''' Table check for the ViewBox tool. It creates the ViewBox tables, seeds default actions and
    ''' icons, and migrates the schema by version number.
    ''' </summary>
    Friend Class ViewBox
        Implements ITablesCheck

        ''' <summary>
        ''' Part of the ITablesCheck contract. It exposes the key under which this tool's schema
        ''' version is kept. The class never reads or writes that stored value itself. It only names
        ''' the key, and the version arrives already loaded as TableCheck's parameter. The value
        ''' comes from a private field that only its initializer sets, so every instance reports the
        ''' same key.
        ''' </summary>
        Public ReadOnly Property SolrotiaSettingsName As String Implements ITablesCheck.SolrotiaSettingsName
            Get
                ' Returns the backing field as it is. There is no setter, so the key can only
                ' change by editing the field initializer below.
                Return _SolrotiaSettingsName
            End Get
        End Property
        ''' <summary>
        ''' Name under which the schema version for this tool is kept. Renaming it makes an existing
        ''' database look unversioned, and TableCheck then receives Nothing.
        ''' </summary>
        Private _SolrotiaSettingsName As String = "Table_Version_ViewBox"

        ''' <summary>
        ''' Together with SolrotiaSettingsName this identifies the check. This property says which
        ''' tool the tables belong to, and the other says where that tool's version is stored. Both
        ''' are read-only and fixed for the life of the instance.
        ''' </summary>
        Public ReadOnly Property Tool As Database.SolrotiaTool Implements ITablesCheck.Tool
            Get
                ' Always holds Database.SolrotiaTool.ViewBox, because nothing in the class assigns
                ' the field after its initializer.
                Return _Tool
            End Get
        End Property
        ''' <summary>
        ''' Tool identifier this check is registered under.
        ''' </summary>
        Private _Tool As Database.SolrotiaTool = Database.SolrotiaTool.ViewBox


        ''' <summary>
        ''' Tests only the Classes, Datasources, Icons and Connected tables. Actions, Users, Groups
        ''' and Settings are not part of this check, so a database missing only those still reports
        ''' true. The table names are passed with their own single quotes included.
        ''' </summary>
        Public Function MainTablesExists(sqlUtil As SqlUtil, ByRef returnError As Exception) As Boolean Implements ITablesCheck.MainTablesExists
            Return sqlUtil.TablesExists({"'ViewBox_Classes'", "'ViewBox_Datasources'", "'ViewBox_Icons'", "'ViewBox_Connected'"}.ToList, returnError)
        End Function

        Public Function TableCheck(sqlUtil As SqlUtil, version As Version, ByRef returnError As Exception) As Version Implements ITablesCheck.TableCheck
            ' Shared by every Execute call in this method. Each non-Nothing value ends the method,
            ' so one variable is enough.
            Dim _sqlError As Exception = Nothing

            ' A missing stored version is treated like an empty database, so the full creation
            ' block runs.
            If version Is Nothing Then version = New Version(0, 0, 0, 0)

            '1. Table erstellen
            If version.Equals(New Version(0, 0, 0, 0)) Then
                ' Scoped to this If block, and overwritten before each Execute below. Every CREATE
                ' in the method uses the same clustered GUID key, the same index options and the
                ' PRIMARY filegroup for both rows and large text data. A new table added here can
                ' copy that layout and change only the columns.
                Dim sqlQuery As String

                ' OBJECT_ID with type N'U' matches only user tables. Any other object with the
                ' same name does not count, and the CREATE still runs against it.
                sqlQuery = "IF OBJECT_ID (N'ViewBox_Classes', N'U') IS NULL " & _
                    " BEGIN " & _
                    "  CREATE TABLE [dbo].[ViewBox_Classes]( " & _
                    "    [GUID] [varchar](50) NOT NULL, " & _
                    "    [Name] [varchar](255) NULL, " & _
                    "    [Description] [text] NULL, " & _
                    "    [Data] [text] NULL, " & _
                    "    CONSTRAINT [PK_ViewBox_Classes] PRIMARY KEY CLUSTERED " & _
                    "([GUID] ASC) " & _
                    "      WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) " & _
                    "      ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] " & _
                    "END "
                ' Execute reports failures through _sqlError and not as an exception. That is why
                ' every statement is followed by the same check-and-return.
                sqlUtil.Execute(sqlQuery, _sqlError)

                ' Stops at the first failure so the next statement does not run against a
                ' half-built schema. Because the method returns at once, a reused _sqlError never
                ' carries an old error into a later check.
                If Not _sqlError Is Nothing Then
                    ' The exception object from Execute is handed to the caller without wrapping.
                    ' Failing at this first statement means none of the later CREATE or INSERT
                    ' statements in the block have been sent.
                    returnError = _sqlError
                    ' Returns the version that was passed in, not a partial one, because the
                    ' version is only raised after its whole block succeeds.
                    Return version
                End If

                ' Uses the same four columns and GUID key as ViewBox_Classes. Its primary key
                ' constraint is named PK_ViewBox_Databases rather than after the table, and that
                ' is the name it carries in the database. Anything that drops or refers to the
                ' constraint by name must use PK_ViewBox_Databases. Because SQL Server constraint
                ' names are unique within a schema, another new table cannot reuse that name.
                sqlQuery = "IF OBJECT_ID (N'ViewBox_Datasources', N'U') IS NULL " & _
                    " BEGIN " & _
                    "  CREATE TABLE [dbo].[ViewBox_Datasources]( " & _
                    "    [GUID] [varchar](50) NOT NULL, " & _
                    "    [Name] [varchar](255) NULL, " & _
                    "    [Description] [text] NULL, " & _
                    "    [Data] [text] NULL, " & _
                    "    CONSTRAINT [PK_ViewBox_Databases] PRIMARY KEY CLUSTERED " & _
                    "([GUID] ASC) " & _
                    "      WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) " & _
                    "      ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] " & _
                    "END "
                ' When ViewBox_Datasources already exists, the IF skips the CREATE. The batch then
                ' succeeds without doing anything, and existing rows stay untouched.
                sqlUtil.Execute(sqlQuery, _sqlError)

                If Not _sqlError Is Nothing Then
                    ' The caller receives the same exception Execute produced, so its message is
                    ' the SQL Server error for the Datasources statement.
                    returnError = _sqlError
                    Return version
                End If

                ' The default action rows sit inside the same BEGIN...END as the CREATE TABLE.
                ' They are inserted only when the table is created here and never into an existing
                ' table. If rows are added or removed by hand, a rerun does not restore them. Each
                ' action's IconGuid must match a GUID seeded in ViewBox_Icons. For example,
                ' ConnectionRemove and the class-record delete action both point to
                ' {694D7A1F-...}, the Delete icon. Changing an icon GUID therefore means changing
                ' the actions that use it. The GUID column and the Guid element inside Data carry
                ' the same value and have to be kept equal.
                sqlQuery = "IF OBJECT_ID (N'ViewBox_Actions', N'U') IS NULL " & _
                     " BEGIN " & _
                     "  CREATE TABLE [dbo].[ViewBox_Actions]( " & _
                     "    [GUID] [varchar](50) NOT NULL, " & _
                     "    [Name] [varchar](255) NULL, " & _
                     "    [Description] [text] NULL, " & _
                     "    [Data] [text] NULL, " & _
                     "    CONSTRAINT [PK_ViewBox_Actions] PRIMARY KEY CLUSTERED " & _
                     "([GUID] ASC) " & _
                     "      WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) " & _
                     "      ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] " & _
                     "  INSERT [dbo].[ViewBox_Actions] ([GUID], [Name], [Description], [Data]) " & _
                     "VALUES (N'{17F7E782-8427-4497-91A3-AAEC9E79687A}', N'Verknüpfte Klasse anzeigen', N'Zeigt die Verbundene Klasse in einem neuen Fenster an.', N'<?xml version=""1.0"" encoding=""UTF-8""?><ViewBox Culture=""en-US"" Version=""1""><Data><Tag>ConnectedShow</Tag><Guid>{17F7E782-8427-4497-91A3-AAEC9E79687A}</Guid><Folder></Folder><Name>Verknüpfte Klasse anzeigen</Name><Description>Zeigt die Verbundene Klasse In einem neuen Fenster an.</Description><IconGuid>{A24AC86E-C8C6-4D87-82CE-C9B84E060D8A}</IconGuid><Job>Jobs\Verknüpfte Klasse anzeigen.dpsjob</Job></Data></ViewBox>') " & _
                     "  INSERT [dbo].[ViewBox_Actions] ([GUID], [Name], [Description], [Data]) " & _
                     "VALUES (N'{29E94324-D5B1-4D7B-9836-C34344DB372F}', N'Verbindung hinzufügen', N'Fügt eine Verbindung in der Verbindungstablle hinzu', N'<?xml version=""1.0"" encoding=""UTF-8""?><ViewBox Culture=""en-US"" Version=""1""><Data><Tag>ConnectionAdd</Tag><Guid>{29E94324-D5B1-4D7B-9836-C34344DB372F}</Guid><Folder></Folder><Name>Verbindung hinzufügen</Name><Description>Fügt eine Verbindung In der Verbindungstablle hinzu</Description><IconGuid>{AAFDA323-6F5E-4673-8EFE-0BA05B0342D7}</IconGuid><Job>Jobs\Verbindung hinzufügen.dpsjob</Job></Data></ViewBox>') " & _
                     "  INSERT [dbo].[ViewBox_Actions] ([GUID], [Name], [Description], [Data]) " & _
                     "VALUES (N'{8D257F5D-11CB-46F2-8B93-3ADD43E8D5B0}', N'Verbindung löschen', N'Löscht eine Verbindung aus der Verbindungstablle', N'<?xml version=""1.0"" encoding=""UTF-8""?><ViewBox Culture=""en-US"" Version=""1""><Data><Tag>ConnectionRemove</Tag><Guid>{8D257F5D-11CB-46F2-8B93-3ADD43E8D5B0}</Guid><Folder></Folder><Name>Verbindung löschen</Name><Description>Löscht eine Verbindung aus der Verbindungstablle</Description><IconGuid>{694D7A1F-CBF3-4A24-912F-3DA715AD1C6C}</IconGuid><Job>Jobs\Verbindung löschen.dpsjob</Job></Data></ViewBox>') " & _
                     "  INSERT [dbo].[ViewBox_Actions] ([GUID], [Name], [Description], [Data]) " & _
                     "VALUES (N'{AE48924D-771D-41B6-ABD4-0DDB0532C907}', N'Editor (Bearbeiten)', N'Editor für das Bearbeiten vorhandener ViewBox Daten', N'<?xml version=""1.0"" encoding=""UTF-8""?><ViewBox Culture=""en-US"" Version=""1""><Data><Tag></Tag><Guid>{AE48924D-771D-41B6-ABD4-0DDB0532C907}</Guid><Folder></Folder><Name>Editor (Bearbeiten)</Name><Description>Editor für das Bearbeiten vorhandener ViewBox Daten</Description><IconGuid>{C2E5A7B0-2DC2-4D0F-99F2-3D5C7FC06AA1}</IconGuid><Job>Jobs\Editor (Bearbeiten).dpsjob</Job></Data></ViewBox>') " & _
                     "  INSERT [dbo].[ViewBox_Actions] ([GUID], [Name], [Description], [Data]) " & _
                     "VALUES (N'{FCA8062C-A8CE-4511-8F47-E4FE0E875358}', N'Editor (Neu)', N'Editor für das Bearbeiten eines neuen ViewBox Datensatzes', N'<?xml version=""1.0"" encoding=""UTF-8""?><ViewBox Culture=""en-US"" Version=""1""><Data><Tag></Tag><Guid>{FCA8062C-A8CE-4511-8F47-E4FE0E875358}</Guid><Folder></Folder><Name>Editor (Neu)</Name><Description>Editor für das Bearbeiten eines neuen ViewBox Datensatzes</Description><IconGuid>{A24AC86E-C8C6-4D87-82CE-C9B84E060D8A}</IconGuid><Job>Jobs\Editor (Neu).dpsjob</Job></Data></ViewBox>') " & _
                     "  INSERT [dbo].[ViewBox_Actions] ([GUID], [Name], [Description], [Data]) " & _
                     "VALUES (N'{2685E3A5-339B-40BA-AF17-F5B52B7A1B65}', N'Klassendatensatz löschen', N'Löscht die markierten Datensätze der Klasse und deren Verknüpfungen', N'<?xml version=""1.0"" encoding=""UTF-8""?><ViewBox Culture=""en-US"" Version=""1""><Data><Tag></Tag><Guid>{2685E3A5-339B-40BA-AF17-F5B52B7A1B65}</Guid><Folder></Folder><Name>Klassendatensatz löschen</Name><Description>Löscht die markierten Datensätze der Klasse und deren Verknüpfungen</Description><IconGuid>{694D7A1F-CBF3-4A24-912F-3DA715AD1C6C}</IconGuid><Job>Jobs\Klassendatensatz löschen.dpsjob</Job></Data></ViewBox>') " & _
                     "END "

                ' Runs as a single batch, so the CREATE and its six seed inserts either all happen
                ' in this statement or the error is returned.
                sqlUtil.Execute(sqlQuery, _sqlError)

                ' The seed INSERTs share the OBJECT_ID guard with the CREATE. Once ViewBox_Actions
                ' exists, a rerun never inserts them, whatever rows the earlier attempt left. Each
                ' Job element follows the pattern Jobs\ plus the action's Name plus .dpsjob, so
                ' renaming a seeded action means changing both values. Three actions carry a Tag
                ' (ConnectedShow, ConnectionAdd, ConnectionRemove). The two editor actions and the
                ' class-record delete leave Tag empty.
                If Not _sqlError Is Nothing Then
                    ' Only the Actions batch error reaches the caller. Earlier tables stay in
                    ' place and are skipped by their guards on the next attempt.
                    returnError = _sqlError
                    Return version
                End If

                ' Icons are seeded the same way as actions: only when this statement creates the
                ' table. This list already contains the three SOLIDWORKS icons, so on a fresh
                ' database the later check at this step finds them and inserts nothing.
                sqlQuery = "IF OBJECT_ID (N'ViewBox_Icons', N'U') IS NULL " & _
                    " BEGIN " & _
                    "  CREATE TABLE [dbo].[ViewBox_Icons]( " & _
                    "    [GUID] [varchar](50) NOT NULL, " & _
                    "    [Name] [varchar](255) NULL, " & _
                    "    [Description] [text] NULL, " & _
                    "    [Data] [text] NULL, " & _
                    "    CONSTRAINT [PK_ViewBox_Icons] PRIMARY KEY CLUSTERED " & _
                    "([GUID] ASC) " & _
                    "      WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) " & _
                    "      ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] " & _
                      "  INSERT [dbo].[ViewBox_Icons] ([GUID], [Name], [Description], [Data]) " & _
                      "VALUES (N'{694D7A1F-CBF3-4A24-912F-3DA715AD1C6C}', N'Delete', N'', N'<?xml version=""1.0"" encoding=""UTF-8""?><ViewBox Culture=""de-DE"" Version=""1""><Data><Guid>{694D7A1F-CBF3-4A24-912F-3DA715AD1C6C}</Guid><Name>Delete</Name><Description></Description><Icon>iVBORw0KGgoAAAANSUhEUgAAABAAAAAQCAYAAAAf8/9hAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAJcEhZcwAACxIAAAsSAdLdfvwAAAAGYktHRAD/AP8A/6C9p5MAAAAHdElNRQfdBR8HCh/QRp4SAAABD0lEQVQ4T2MYZuD/3Lb//1sz/v8vD9eBCpEG/i/u+/+/IuL//8pIkCEWUGEwAPLz/s9s/A/l4gZAhflgA0AGlYfHAzHz/+4CIBsolulhC1WGHwA1Bf+vjPr/vzrm//+mtP//8wP+/0+wlYNKEwf+5/u7/s9w//8/zub//zAjZ6gwcQDoVIP/yU7//wcZ/P/vrPj/j4/O//+2EpxQafwA5FSIRoX//+1lWv9bigV+UGH+/zHcjnAAgsB/b/X//02F/v/X5vj/30KEDyT2d0Ld/yOiDP+/1mbjN+S/q6Lof022/x/UOf5fCXBEUfw02O7/CkFGIqJRl93/hjLX//8qDEZQITh4J88QDmUOH8DAAACB3oJlPOlcFgAAAABJRU5ErkJggg==</Icon><Identification></Identification></Data></ViewBox>') " & _
                      "  INSERT [dbo].[ViewBox_Icons] ([GUID], [Name], [Description], [Data]) " & _
                      "VALUES (N'{A24AC86E-C8C6-4D87-82CE-C9B84E060D8A}', N'Window', N'', N'<?xml version=""1.0"" encoding=""UTF-8""?><ViewBox Culture=""de-DE"" Version=""1""><Data><Guid>{A24AC86E-C8C6-4D87-82CE-C9B84E060D8A}</Guid><Name>Window</Name><Description></Description><Icon>iVBORw0KGgoAAAANSUhEUgAAABAAAAAQCAYAAAAf8/9hAAAAIGNIUk0AAHolAACAgwAA+f8AAIDpAAB1MAAA6mAAADqYAAAXb5JfxUYAAAAJcEhZcwAACxIAAAsSAdLdfvwAAAI1SURBVDhPpZLNSxRxGMf3P+nQpVOyh4IIIjoEeqggCC9dDC/RoTxYGEaB1aEIQ5MsijBEStQgUVNIbKHsTW0zdXddZ9d9VTfddWdm5/3Tb8Y3sr1UA98Znh98P8/3eX7jA/5LvnDfvs7852OtLDcMRXr3mmQvjijTVU3i/Fo5w275jNDJhtiQ36Fwl8S7aig0Iw3sd+Rg5c1yht3yuZ0ptoH5gWKqR3wDuHVkpp36x1kutGaouZem+naKEzeSHL+a5Eh9gkN1i8IvAKGXe8z46GnkbB82edSVftx6cfggd14ZNHXrNHZpXO5QufRE4Xy7Qu2DIv7arxsAL0GhBbRRD+ImcevZ7w+9zmdupahqTHB0s+uWKmrGNwBm+NQVadCPvdRI+v1ZyLeIHVSgZ57hOM62dNOmWLLJrVskciYHKs9tAMS226bGGiDXTHbsMNJcO2rsPtnJ62i6I0wWa0WTpTWDxLJONF1iYOzbDsB9Pe0NeF22HssWHQ0bxTXLJst5g1TOQMpohBbLAB69eLsNEF4R10HVLAqyRa5gkPlpEM9qRJIlfkjqn4C2zuHNWcUOLYeSbrOuWKyui/9qVRfRNaKpEjNxlamoTPebqd8BLR2DHsC0xGWI6LIqzN7cJkkx90KmJKKrBBcUvoRknvdPlgfohuPNnRfRV/Im6ZxOTMwdTqhMSwoTYZmPM8XyAPea5ubjBGdjfApKBCYkRsajvA7M0zMaoWtkR2UB7sHfahvw78L3C5dKJ5JQyEVrAAAAAElFTkSuQmCC</Icon><Identification></Identification></Data></ViewBox>') " & _
                      "  INSERT [dbo].[ViewBox_Icons] ([GUID], [Name], [Description], [Data]) " & _
                      "VALUES (N'{AAFDA323-6F5E-4673-8EFE-0BA05B0342D7}', N'Add', N'', N'<?xml version=""1.0"" encoding=""UTF-8""?><ViewBox Culture=""de-DE"" Version=""1""><Data><Guid>{AAFDA323-6F5E-4673-8EFE-0BA05B0342D7}</Guid><Name>Add</Name><Description></Description><Icon>iVBORw0KGgoAAAANSUhEUgAAABAAAAAQCAYAAAAf8/9hAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAHnSURBVDhPY6AZELIJdRd2iPIVcYrxFXWMdIUKEw+Uq1a/UWrZ9V+lfd9/9foNz6HCxAPDtm1vDCYe+6834dh/7abNpBtg0rnzjcnU0/8tZp7/b9m/j7ABgqoGjMLqRoyiGsaM0iZOjFZ9e99Yzzr/337+5f8u048+1/KKYZTUs2QU17FgFANiqDYIkLQJdNJu2vLFsGPnF4u+fV/tJx/+6jT3/D+vpTf+B6y+9z9k/cO/4WvvfPVdfuOL6+JrX5wWXf+iG5plB9XOwCDtEOqq3rb3v0Hf4f8WU078d557/n/gylv/Q9fe+x++4eH/iM1P/kdsef4/ePPz/25rHv13Wfv0v2FkviNUOwODnHO4q073gf9mk479t5915n/Aihv/w9fe/R+98eH/uK1P/sdtf/4/dser/1E7Xv/32fDsv8eGF/9NYgoRBsjbBdgY1a++b9224b5b//b7wTMP3E/YeO9P0tbH/1N2PPuftuv575ilZ+5HLj1733feqfte807fNwrLtIBqxw5S11x+m7Hr2f+svS//Z6y/Rno0Zqy/+jZv74v/+Qde/8/edIMcA669zQbannvgDdCAm6QbkLru2pvU3S//p+99/T91/XXSDbAJTTJxism2dIrNtrANTzGGClMbMDAAAFhb7qs8jndHAAAAAElFTkSuQmCC</Icon><Identification></Identification></Data></ViewBox>') " & _
                      "  INSERT [dbo].[ViewBox_Icons] ([GUID], [Name], [Description], [Data]) " & _
                      "VALUES (N'{C0D2BD65-84C6-48C3-8D9D-1B0153A3B886}', N'List', N'', N'<?xml version=""1.0"" encoding=""UTF-8""?><ViewBox Culture=""de-DE"" Version=""1""><Data><Guid>{C0D2BD65-84C6-48C3-8D9D-1B0153A3B886}</Guid><Name>List</Name><Description></Description><Icon>iVBORw0KGgoAAAANSUhEUgAAABAAAAAQCAYAAAAf8/9hAAAABGdBTUEAALGOfPtRkwAAACBjSFJNAAB6JQAAgIMAAPn/AACA6QAAdTAAAOpgAAA6mAAAF2+SX8VGAAAACXBIWXMAAAsSAAALEgHS3X78AAACTElEQVQ4T42TS0wTURiFu3Xnzq0rF+pO3Rg3xpUJGzVRWJiodWMTExYKkuD7BQpIRUDTCpZC1RZKKS2laFteFSgxRIlQ+pq+W5AGBBRKH8d773SwNTF18SeTycz5/nPuuSKVcRrCdBkcbDr7p6DUT6KjbwIK3Se86bWjXTuGtp5RvO4egVwzDJnaxoYJZLNZNr+k5TvP/5p0JovtVAabyQwk1dJCgY2aywUf/z35PztmnCi5eAMiuvJnbgMaRwI/qk5BNryIV9Y4Wi1xNH+I4bk5ikZTFPUDETwxhPFYH8JNtR+Xmhdw7IyEFxAICcnxAqIw+eT1zQxWf6Yx6nDiyEkxRDQwu2sd2ukEFi8cxktCbvkYQ9NQDNLBKBoI+Skh1+rDeNQXwv3eIKrecWwDJkDTFkjRsoNFyctracRXUjBPuHkBelSWuTWop5YRKT2AFznfz0wR1BuJ737im5AfEPLdniDxH8D1Lh/ELbkN6DkLRCpQjBxOpOBf2oZuJLcBLcnQ7CqU40sInd2PxjzfNSTxhzriWxvEne4AS79C5cPVNg/KGuZ4AdowYQP/6X1Fye5YEvORJN5aPLwArefg1xXIbHG4SvaijviuLfAdwC1NANXv/Sz9a50+XJG7cK7uGy9Auy14/nJiT1HybHALM9wW2k1eXoBeDMX4d9Y0+9HdO77vEd+3iW9KrlRxqCDJlyu8kMjdON/kRKmQAb1RQreth3axhlknF9g5G8fcLG21zcM8K81eRpYN+NBq4P4I0FtFLwbtNn35/yPGbw+rOCAFTZqfAAAAAElFTkSuQmCC</Icon><Identification></Identification></Data></ViewBox>') " & _
                      "  INSERT [dbo].[ViewBox_Icons] ([GUID], [Name], [Description], [Data]) " & _
                      "VALUES (N'{C2E5A7B0-2DC2-4D0F-99F2-3D5C7FC06AA1}', N'Grid', N'', N'<?xml version=""1.0"" encoding=""UTF-8""?><ViewBox Culture=""de-DE"" Version=""1""><Data><Guid>{C2E5A7B0-2DC2-4D0F-99F2-3D5C7FC06AA1}</Guid><Name>Grid</Name><Description></Description><Icon>iVBORw0KGgoAAAANSUhEUgAAABAAAAAQCAYAAAAf8/9hAAAABGdBTUEAALGOfPtRkwAAACBjSFJNAAB6JQAAgIMAAPn/AACA6QAAdTAAAOpgAAA6mAAAF2+SX8VGAAAACXBIWXMAAAsSAAALEgHS3X78AAAByElEQVQ4T6WQ3y+CURzG/UfmwoUbc2XjwqW5ztyY2bhgY2a2xoXNbFSThaLIbyYppaRIJSwNw+bHGzK5kKTe6nHOy5vOsLEunvc95+x8nuf5ngIAeUn49E4/IFfdugd0qsNoGb5Hw+AdJH23qOkJoaqLQ3k7h9KWG5Q0XxM0x0DjAEbtGSitachNKfQbePQuJiGdSaBj8g2tmlc0qWKoH4qhThZFUd0eayBKqg2jbTSMRsVHcnV3CJUdNyj7TBVVKHF/GUyu+pDJZLJy+S+Y/ZrzSPgn+TSi8TSmDG4UV9R+GYwvuxlg03fG7Ffsh0gQ+IXAkWgK2mUXazAyv4WDE05I3vSdw7Z7CsvOsZBM4SWrH7MmL/QkmcJj8w7WQKnfYBLXCSyuaW0KR6I8QpEkzu+SUM3YWAO51swYmJzBLPwST0G/6gb3xAtw4DoB5ZSVNRjQGOEJXMKyTWpvHcGQW5vAtLZ6wQHVrA1KvRUKnfm7QW6DRYtfeO3H5xSpzUNNZg5cJeA5i8MejEE2YfrdgNaeozMTmCOwOPMH/Arjfgz0/jcDh/dUqE1h8bVp8gitTWZW6NaFZHr3RwN68F9lDfLRj4d/FwreAXS1HIGEVowqAAAAAElFTkSuQmCC</Icon><Identification></Identification></Data></ViewBox>') " & _
                      "  INSERT [dbo].[ViewBox_Icons] ([GUID], [Name], [Description], [Data]) " & _
                      "VALUES (N'{BF9C7EF7-FFBC-45BC-8FDB-CC0256C2D894}', N'SOLIDWORKS Assembly', N'', N'<?xml version=""1.0"" encoding=""UTF-8""?><ViewBox Culture=""de-DE"" Version=""1""><Data><Guid>{BF9C7EF7-FFBC-45BC-8FDB-CC0256C2D894}</Guid><Name>SOLIDWORKS Assembly</Name><Description></Description><Icon>iVBORw0KGgoAAAANSUhEUgAAACAAAAAgCAYAAABzenr0AAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAJcEhZcwAADsMAAA7DAcdvqGQAAAAHdElNRQffCQINAhXflruaAAAGLElEQVRYR8WWC0xVdRzHzzn34uMC8hCEEHWsgW5ppOAjzBjNwulmzrKHLax8lU6xaS4tZ9Nlc7qVc85HzmVqZpGFTTTMNNN8bS4z0vmqCQUoagoqz/vt9/2de+64cmKEW7l9PZzfOff/+/we/9//GAD+V7kaW9PCxWspzJ23FLPyJ2PS5NF46slMPJrVQa+5o+fJa+6/dZOrsbnECYX+fT3oP8AKatm0MKx506Ny/s7JMRAbY2LokARkD39Wfu6+ZnO1MEhklEY3Z9oQjcqQ17YsiseUXAO7V4fhRqksfmspcHMWUN0PqPMGdWBXZ4x/2oeUpA76u/7DN8qyoT6aS//Lfdii0Le3iZxhaXjtRY9q7TtejYwLoWw4Lp4ciQnje2qUK+ZFY/e6aCxb0FMd9kk1YHkNdJZMdco1kTjdq7/jfWJqurhpBSDwD93jTY0QZWnqEGUj0XR2qA1Q9ThwZbxoFCoPDVBbbJKF+6db6POBiYxCCyPOJeL18hF47/JLqpcvDsTgkk5IXupFx4ROSB00Vdy1AnC6oLOmbvMSSefZB9B4THQw2QaozgIaNsB/8y19RlvcOC+8yYY6H1MRpU6P1O7A8bojeuX9I7/GIfWwift2G/A+Z8ET6QsBCQHwVyTj0vEems53XzDh3yY2EZ8pQFMx/KVvoH5nhA1Q0hVxa20IZoIQr157SLMwoXRQiHO+55lowjPYghlp2mu2ALgwUFW+Mwk5fQ1turo9cfbL9QUK0FC+KGiL+SUNSeKIVy7Meid8bqlDj2TFXCwOxanZ1VDxHc2C2HTNuwFwaVKw7jV7e2P8MANsTn3W+J2ty28HAeh8Tu1yFSHMfI8dnUfSLVlhM0bPjkbaV2mqpJ2JCFsfpmC6ZosMVK0AatfYICXZqD08EHOe72a/XL9XVKjPGorD1ZZV8YTWm5pROR1RRVFqJ0jkh5EYe2QsVv62Elv/2KrXvJI8BbGWB4JyBWg6Ic12SGtNCDYir6jf4wKQheLaXSoCMELarZUWcn7IQdG1IoXj9f3qZfoO7b4VPneAhivRUuNXBOKA7bByJhpPZ9hbUgH2wX9pZrAJCfBJ/QZdPPvig5KBjmpnmumIYAU3CpBXnof0C+mIPxGvWWqRgYzMfpROMd1mBGg6Y2eC9xVjZcoV2To7JQTAiSzl5wRtPNq9q7yafqc03C2eozLQ9liwNtnNGQJAdYn0Udi/rTdQM0OiZdcLBMW+4L3If2ZcsARdforBsPPZSD+difDD0UGA8I/CkX8uX6Pnc8e5ITuE5THnuwC0gLj9jO2YPaHZOCoAhQpQ842ps4JbKmy/Lyg64MJOCQiRcjBFwRi5Og9sTVcAKibGR2Hvtu6B4TNXVGyDSElwbS4aTyXgzvemnorcahpdIEIubKwy4PvUp01Jx7xn3emYs8IXEThf3AAoB4KHjZ52tycKwMeaAT0F5UwgRONxA2NkWHFRTS+dyZKMkg4pppuQXWQQDc00sXqGiU2zA9NVfLVw7ighLozSw8lf3csuScNCW9WSFRlYOBYFHPRifp6BiF62YwWQOcBzgmXqFmvq87qvbdV8ZqCqoA0AVAiEnBO4NcrOBgFki+p8+DECjd/akTFKLkynnKK3t9tO+ZzvEfiO7LTLbQWgHIgdy000no+R9A+ysyG9wKGkc0KywEOLEFyYVzriScqzRbcx32fpZLCVb7e/Fbh+C4duciAKl0g0pyQSfi/w+4BZkFLQxmivBnqA21SHF/uFI5wNLEOMEDxHyja3sgv+SSGZIMSFSC2LluZ3S3dF5UYbgFnRAaZbVwC4naV0tF/f3rF9AFQIhOwAOkaFreYAPE21TwjAq5St4Uwi7uzzoWqLgXMb/kUP3C35HqQUwn9STIRwyYA2K9Mu9WfG+Pz6lwb+XGfdGwDlQGhPSCYIwunIxRVAZgR7hKcrm47PrkqPELBUhhI/4+8JgIqL8lD4YoE4lG3GJnQAGC0h+D3xV1EHdc69v0UGUI+kroiM7Rf8XHddvK1qDsEB4wAw1Yzace7m2FHIgu2RfMpTOl4dADolBG38ynZz7KiFoT1yINZPtbdXWxw7cjW2R49ldDdFCtAWx45cjf+dYPwNvzrZ4pvkeMQAAAAASUVORK5CYII=</Icon><Identification></Identification></Data></ViewBox>') " & _
                      " INSERT [dbo].[ViewBox_Icons] ([GUID], [Name], [Description], [Data]) " & _
                      "VALUES (N'{FA45E1D8-501B-4A1E-8B1C-2695EE0CD2B5}', N'SOLIDWORKS Part', N'', N'<?xml version=""1.0"" encoding=""UTF-8""?><ViewBox Culture=""de-DE"" Version=""1""><Data><Guid>{FA45E1D8-501B-4A1E-8B1C-2695EE0CD2B5}</Guid><Name>SOLIDWORKS Part</Name><Description></Description><Icon>iVBORw0KGgoAAAANSUhEUgAAACAAAAAgCAYAAABzenr0AAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAJcEhZcwAADsMAAA7DAcdvqGQAAAAHdElNRQffCQINARcatYl1AAAGlElEQVRYR8VWaWxUZRT93sx0obTQBShQKIoUBCEIorIEtYqiLFWEiBqBKCCCIGjUUBQxEIwsxiAxSFB/oEhYRbBAQDTKpsgqIAqyFmjoVBCmU+w2x3vu19eU9om1P3SSMy/zzXvfOd+95977DID/FZ6L18O0GQsdAV7NnoVJE0dj1OgsDH64G+7qGa3XvlnZcpv3s17wXKwKIXFI1KWjH126+irxzsQAPpjsV8wdbfSamWmQnOSgV/dU3N1nqDzuvWdV1FiQkznu6V4e111PZeS2JdMb49n+BhsXROFyrmwenglcmQSEOgPFgUp8t6Eehg+pjxta+PS56vtXh3717eFzMnu3Rcd2DngdO8yvWPimPaVulNcHJw70w4gn0/WU87ITkfN+IuZMTcfTTzXRCEUFjF6H3udg2kijzzXN6HwNYXXYL/tBy1R7QpzJUELk9kPkaE8r4KL8zh8GBPvjwvauuuYSffpWAHs/Mgh94eDyKoOLqwUrrIAWswImJjXWZNwx5hpiF/bLfrDv65s0dNwQRzoBezujZFu6FRDqAZR+LNcpiBxvr2thIbq0LBoX17dRhHb3Qsm+dIR3BnBxnRWQsdMxzTYaE3jcZ/wJcTWEXCOgLD8NZ35sqal4a6yDknUOsMxupALKNgNXF1UKCC3xqcCy/LeBosWC2fL/Yyg+2QZ/bInRe0jeaGHA+Ec6xn+nzzgJDrm8BZTntUbZ8c4oPN5Sy4qmK17qChCzlW0VLAHOttO1y8ujUXbqHksukUH4AUlRB1w9FI9Lm+1zTooxBMk1CiKEH28BwQyUnxih+S8+n65u3iBG5H+40hYo3yNYCch/XCtcEaM+YUVEgt1EWAwiPzsIfyse2GAFtF3T1hDNc5qaqA+jjDPjOgK4SSR/HlD4HlAwWCMyeUySbkRxKoA+OJWqa0Vr4tSkWo5i3NL9PiXn6V0PLD231Mw/Od8MPzxchfjm+sjlLaD0XGsrgEQMd3CUpiTyazMNra7TA0eTdXNGgKbjPeFdASUPb3GUfOccK4Cd8d3QHDPhwvMmc2umiZsXZ8k8BQQTUZr3jCUv/8WaTkTQdFqWXJN8Rw4m6uZXllvCY8v9OLBIqifbYPJQgyHdDXpnGNzbwUGrFKPNrPHexqbh+obeEbitWyfD9skuxrBrSKuJYEr0t0QA38erAJLd383gxiYGWbcazB1k8NV4g4NTHfw2y6dY/ZJBh3QrZmDWc/D0ANH/kXFIahCFb5YloPS8GK5otBCK4VSEiGHrZQrojwoBrww0WCxlTUKX9OSCJO0JbFYFW1og+GU8gmvsvEhrZKPhKaCGCPEDigcKuXiCUSAogLW+PxZdWjtapiTNlS54fnmCkoaOPoGr5yahOPgarp4ehfCh2xHa1VD9kbvW6DPNkiVi/YcIZTUBBEU0SorWllxyOq2iAU0QSP0zEozAmTQ13YOSa+b7/CdGT8pO6JIT9FP4WHvpC9Eo3uPonmzfqUkVvcVLAEERKYlR+gAdrz1AOpxGo3S6FSW9oOQHG4XeHeV0K2QObGuAwkMZSspmxoZ0YrNf5wXnDAXTqDTvdQUQFNEkOQY5s6Xd/hSLSKhlRUokGhUdL3IkFthutG3TaKwGRqZgm6PzhAYlMQUwTWztRGFtBBAU0Tg5GjkzpUSlyXBWKLlEQ5uWRCciUaAInoxkrAyajaHeJM9xYJG0dLODyI5oBadmrQQQVUUw5OXHE2zb5Xjm2BZDRvaLQCHY9Lo9GU9L4j83xtphxWamrbqdPl8k99ZaADFg0Hg15udvyHDaJm1ZNqEHcK6pFXRC1sTlnI7cOH+xiBVifX9g+bJyWNbiHabtck4tU1AVroi1M2TznT6bfxk+igL5vdeemhsXfBaH0rPSuFgxKkDIJXWRvI4o2RFV+bLCfWsQXQ8UkZIYa0VIOnhy5IkHKEDS4Jrr91XJtqWTnKniHJEBVrInTsPPCNVJAEERDeJtddCYrogaAhgBnlzImSb2Ac4NvrLRI3UWQFBEfP36Ggl6gu8ArAZXQHBllH1RkfnBwcUuyLzzXZGnX/rivzShFwY8+oKKWJ1tS4xwPUCSot2NUHxY3hM3yTujjGeSr5AqYQtPTUnCQ1ky4GQfz81ri6oiqjYYCiDplU1+PfmyKY4SpzVJqCR2cc2GdQFFJMQnKonbYlWAnJjNicStm9evQeyixkJd4Ipwc8sRzdZ8c6t6f0vswnOxLqCITrf0UgE89T8Ru/Bc/O8A8xeNLhP6wnIWQQAAAABJRU5ErkJggg==</Icon><Identification></Identification></Data></ViewBox>') " & _
                      " INSERT [dbo].[ViewBox_Icons] ([GUID], [Name], [Description], [Data]) " & _
                      "VALUES (N'{20B4DB25-69C2-43D6-8408-0A778C7A440C}', N'SOLIDWORKS Drawing', N'', N'<?xml version=""1.0"" encoding=""UTF-8""?><ViewBox Culture=""de-DE"" Version=""1""><Data><Guid>{20B4DB25-69C2-43D6-8408-0A778C7A440C}</Guid><Name>SOLIDWORKS Drawing</Name><Description></Description><Icon>iVBORw0KGgoAAAANSUhEUgAAABAAAAAQCAYAAAAf8/9hAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAJcEhZcwAACxIAAAsSAdLdfvwAAAAHdElNRQfgCRoOGQaQ2UWPAAACLElEQVQ4T6WTzW8SQRjGpwZcQBL14AHp2l3WZb8XiJVQ+4eZePE/aOKpF2NM/Lg3aSKxmugFeyACS2BZrBcDEgJIOJBwEB5nZilGPfg1yZOdvLPPb9555x3y3yORSCCXy8F13b8S8zAvKRaLWCwWqNfrqNVqv6jZbGI+n6PVam1i7F/mYV4OaDQaSCYjcJwIpVOxr34RpnwFYvo6X9c0FbpG/9EjSF6K8NgGwIi2TTCbEbob1XgL8/pVfHyyByeb5uuuk0HjNIHZ+wtwVMJjPwA0jSAICM6Y3sRx9mwP7+7HYWauhRsYN/HqoITOQQJ66icAO58kifQIIt2JyqIyZNhZEYV8jq/v79+BpclwtBuQdkQe2wBWqxWGwyH6/T4ns0J5nofBYIDRaMQL1m63N0Vk6vV6yOfzIeB8BEEARZFgmins7t7CeDzm8el0ilKpBN2woFkuVMOhcxOxWOx7BpPJBJVKBbouoFwmMIw0ut0uN7MsTMvG4dMjPHhRw73Hpzh89ByyLIcAlp6iyNS8jUJhC16dQBIFmOoOz4T1gqIoyKgaFNOFlHWg0LlwngE7t0qvplolaDUIvnhxeA9LOLkbhSGvb8G2cXRchu934Hc6eFv7AI3COCBspGjYSOsmcpXLMLejtJFSHMDa1/cDfF2u0Jut8PozoOZuh4DftTK7jRDQoeYlXn5a4qTqQ6OF/KPHZFkWr7im6zBsF7Lh0hpkIQgC1m/yXwch3wBmxQrr7cHInwAAAABJRU5ErkJggg==</Icon><Identification></Identification></Data></ViewBox>')" & _
                      "END "

                ' Sends all eight icon rows in one batch: Delete, Window, Add, List, Grid and the
                ' three SOLIDWORKS icons. The seeded actions use only four of them. Window serves
                ' ConnectedShow and Editor (Neu), Add serves ConnectionAdd, Delete serves
                ' ConnectionRemove and the class-record delete, and Grid serves Editor
                ' (Bearbeiten). The link exists only inside the XML in the text Data column, and
                ' no foreign key connects the tables. That is why ViewBox_Actions can be created
                ' and filled before ViewBox_Icons exists. With IGNORE_DUP_KEY OFF, a repeated GUID
                ' in this list would make the batch report an error.
                sqlUtil.Execute(sqlQuery, _sqlError)

                ' Icons is the last table that gets seed rows in this block. What remains is empty
                ' tables and the SOLIDWORKS top-up.
                If Not _sqlError Is Nothing Then
                    ' The error for the icons batch goes to the caller. The three tables created
                    ' before it remain.
                    returnError = _sqlError
                    Return version
                End If

                '2. Table updaten
                sqlQuery = "IF OBJECT_ID (N'ViewBox_Connected', N'U') IS NULL " & _
                       " BEGIN " & _
                       "  CREATE TABLE [dbo].[ViewBox_Connected]( " & _
                       "    [GUID] [varchar](50) NOT NULL, " & _
                       "    [GUID_1] [varchar](50) NULL, " & _
                       "    [GUID_2] [varchar](50) NULL, " & _
                       "    [DPSGUID_1] [varchar](255) NULL, " & _
                       "    [DPSGUID_2] [varchar](255) NULL, " & _
                       "    [Equal] [smallint] NULL, " & _
                       "    [Attribute1] [varchar](max) NULL, " & _
                       "    [Attribute2] [varchar](max) NULL, " & _
                       "    [Attribute3] [varchar](max) NULL, " & _
                       "    [Attribute4] [varchar](max) NULL, " & _
                       "    [Attribute5] [varchar](max) NULL, " & _
                       "    [Attribute6] [varchar](max) NULL, " & _
                       "    [Attribute7] [varchar](max) NULL, " & _
                       "    [Attribute8] [varchar](max) NULL, " & _
                       "    [Attribute9] [varchar](max) NULL, " & _
                       "    [Attribute10] [varchar](max) NULL, " & _
                       "    CONSTRAINT [PK_ViewBox_Connected] PRIMARY KEY CLUSTERED " & _
                       "([GUID] ASC) " & _
                       "      WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) " & _
                       "      ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] " & _
                       "END "
                sqlUtil.Execute(sqlQuery, _sqlError)

                ' The statements after this one create tables that MainTablesExists does not test.
                If Not _sqlError Is Nothing Then
                    ' The caller receives the error from the ViewBox_Connected statement.
                    returnError = _sqlError
                    Return version
                End If

                ' Users, Groups and Settings are created empty. No code in this method writes rows
                ' into them.
                sqlQuery = "IF OBJECT_ID (N'ViewBox_Users', N'U') IS NULL " & _
                    " BEGIN " & _
                    "  CREATE TABLE [dbo].[ViewBox_Users]( " & _
                    "    [GUID] [varchar](50) NOT NULL, " & _
                    "    [Name] [varchar](255) NULL, " & _
                    "    [Description] [text] NULL, " & _
                    "    [Data] [text] NULL, " & _
                    "    CONSTRAINT [PK_ViewBox_Users] PRIMARY KEY CLUSTERED " & _
                    "([GUID] ASC) " & _
                    "      WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) " & _
                    "      ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] " & _
                    "END "
                ' Guarded like the other CREATEs, so an existing ViewBox_Users and its rows are
                ' left as they are.
                sqlUtil.Execute(sqlQuery, _sqlError)

                ' A failure here leaves the five tables before Users already in place.
                If Not _sqlError Is Nothing Then
                    ' Hands the Users statement's exception to the caller.
                    returnError = _sqlError
                    ' Still 0.0.0.0. The guards make the retry skip the finished tables.
                    Return version
                End If

                ' Uses the same four-column, GUID-keyed layout as Users and Classes, with no seed
                ' rows.
                sqlQuery = "IF OBJECT_ID (N'ViewBox_Groups', N'U') IS NULL " & _
                    " BEGIN " & _
                    "  CREATE TABLE [dbo].[ViewBox_Groups]( " & _
                    "    [GUID] [varchar](50) NOT NULL, " & _
                    "    [Name] [varchar](255) NULL, " & _
                    "    [Description] [text] NULL, " & _
                    "    [Data] [text] NULL, " & _
                    "    CONSTRAINT [PK_ViewBox_Groups] PRIMARY KEY CLUSTERED " & _
                    "([GUID] ASC) " & _
                    "      WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) " & _
                    "      ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] " & _
                    "END "
                ' Does nothing when ViewBox_Groups already exists.
                sqlUtil.Execute(sqlQuery, _sqlError)

                ' Same check-and-return as every other statement in the block.
                If Not _sqlError Is Nothing Then
                    ' Hands the Groups statement's exception to the caller.
                    returnError = _sqlError
                    ' Returned as 0.0.0.0.
                    Return version
                End If

                ' Settings has no Name or Description columns, unlike the other GUID-keyed tables.
                ' Code reading it must not expect them.
                sqlQuery = "IF OBJECT_ID (N'ViewBox_Settings', N'U') IS NULL " & _
                    " BEGIN " & _
                    "  CREATE TABLE [dbo].[ViewBox_Settings]( " & _
                    "    [GUID] [varchar](50) NOT NULL, " & _
                    "    [Data] [text] NULL, " & _
                    "    CONSTRAINT [PK_ViewBox_Settings] PRIMARY KEY CLUSTERED " & _
                    "([GUID] ASC) " & _
                    "      WITH (PAD_INDEX = OFF, STATISTICS_NORECOMPUTE = OFF, IGNORE_DUP_KEY = OFF, ALLOW_ROW_LOCKS = ON, ALLOW_PAGE_LOCKS = ON) ON [PRIMARY]) " & _
                    "      ON [PRIMARY] TEXTIMAGE_ON [PRIMARY] " & _
                    "END "
                ' This is the last CREATE in the block. Only the SOLIDWORKS icon top-up follows.
                sqlUtil.Execute(sqlQuery, _sqlError)

                ' A failure here leaves the other seven tables created. The next call only has
                ' Settings and the icon top-up left to do.
                If Not _sqlError Is Nothing Then
                    ' Hands the Settings statement's exception to the caller.
                    returnError = _sqlError
                    ' Returned as 0.0.0.0.
                    Return version
                End If

                ' This covers an icons table that already existed before this block ran, so its
                ' seed inserts above were skipped. The three SOLIDWORKS icons are added only when
                ' none of them is present. If even one of the three exists, the count is non-zero
                ' and none are inserted, so a partial set stays partial. The GUIDs in the IN list
                ' must stay identical to the ones in the INSERTs below, or duplicate keys will be
                ' attempted.
                sqlQuery = "IF (SELECT COUNT(*) FROM ViewBox_Icons WHERE [GUID] IN (N'{BF9C7EF7-FFBC-45BC-8FDB-CC0256C2D894}',N'{FA45E1D8-501B-4A1E-8B1C-2695EE0CD2B5}',N'{20B4DB25-69C2-43D6-8408-0A778C7A440C}')) = 0 " & _
                    "BEGIN " & _
                    "  INSERT [dbo].[ViewBox_Icons] ([GUID], [Name], [Description], [Data]) " & _
                    "VALUES (N'{BF9C7EF7-FFBC-45BC-8FDB-CC0256C2D894}', N'SOLIDWORKS Assembly', N'', N'<?xml version=""1.0"" encoding=""UTF-8""?><ViewBox Culture=""de-DE"" Version=""1""><Data><Guid>{BF9C7EF7-FFBC-45BC-8FDB-CC0256C2D894}</Guid><Name>SOLIDWORKS Assembly</Name><Description></Description><Icon>iVBORw0KGgoAAAANSUhEUgAAACAAAAAgCAYAAABzenr0AAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAJcEhZcwAADsMAAA7DAcdvqGQAAAAHdElNRQffCQINAhXflruaAAAGLElEQVRYR8WWC0xVdRzHzzn34uMC8hCEEHWsgW5ppOAjzBjNwulmzrKHLax8lU6xaS4tZ9Nlc7qVc85HzmVqZpGFTTTMNNN8bS4z0vmqCQUoagoqz/vt9/2de+64cmKEW7l9PZzfOff/+/we/9//GAD+V7kaW9PCxWspzJ23FLPyJ2PS5NF46slMPJrVQa+5o+fJa+6/dZOrsbnECYX+fT3oP8AKatm0MKx506Ny/s7JMRAbY2LokARkD39Wfu6+ZnO1MEhklEY3Z9oQjcqQ17YsiseUXAO7V4fhRqksfmspcHMWUN0PqPMGdWBXZ4x/2oeUpA76u/7DN8qyoT6aS//Lfdii0Le3iZxhaXjtRY9q7TtejYwLoWw4Lp4ciQnje2qUK+ZFY/e6aCxb0FMd9kk1YHkNdJZMdco1kTjdq7/jfWJqurhpBSDwD93jTY0QZWnqEGUj0XR2qA1Q9ThwZbxoFCoPDVBbbJKF+6db6POBiYxCCyPOJeL18hF47/JLqpcvDsTgkk5IXupFx4ROSB00Vdy1AnC6oLOmbvMSSefZB9B4THQw2QaozgIaNsB/8y19RlvcOC+8yYY6H1MRpU6P1O7A8bojeuX9I7/GIfWwift2G/A+Z8ET6QsBCQHwVyTj0vEems53XzDh3yY2EZ8pQFMx/KVvoH5nhA1Q0hVxa20IZoIQr157SLMwoXRQiHO+55lowjPYghlp2mu2ALgwUFW+Mwk5fQ1turo9cfbL9QUK0FC+KGiL+SUNSeKIVy7Meid8bqlDj2TFXCwOxanZ1VDxHc2C2HTNuwFwaVKw7jV7e2P8MANsTn3W+J2ty28HAeh8Tu1yFSHMfI8dnUfSLVlhM0bPjkbaV2mqpJ2JCFsfpmC6ZosMVK0AatfYICXZqD08EHOe72a/XL9XVKjPGorD1ZZV8YTWm5pROR1RRVFqJ0jkh5EYe2QsVv62Elv/2KrXvJI8BbGWB4JyBWg6Ic12SGtNCDYir6jf4wKQheLaXSoCMELarZUWcn7IQdG1IoXj9f3qZfoO7b4VPneAhivRUuNXBOKA7bByJhpPZ9hbUgH2wX9pZrAJCfBJ/QZdPPvig5KBjmpnmumIYAU3CpBXnof0C+mIPxGvWWqRgYzMfpROMd1mBGg6Y2eC9xVjZcoV2To7JQTAiSzl5wRtPNq9q7yafqc03C2eozLQ9liwNtnNGQJAdYn0Udi/rTdQM0OiZdcLBMW+4L3If2ZcsARdforBsPPZSD+difDD0UGA8I/CkX8uX6Pnc8e5ITuE5THnuwC0gLj9jO2YPaHZOCoAhQpQ842ps4JbKmy/Lyg64MJOCQiRcjBFwRi5Og9sTVcAKibGR2Hvtu6B4TNXVGyDSElwbS4aTyXgzvemnorcahpdIEIubKwy4PvUp01Jx7xn3emYs8IXEThf3AAoB4KHjZ52tycKwMeaAT0F5UwgRONxA2NkWHFRTS+dyZKMkg4pppuQXWQQDc00sXqGiU2zA9NVfLVw7ighLozSw8lf3csuScNCW9WSFRlYOBYFHPRifp6BiF62YwWQOcBzgmXqFmvq87qvbdV8ZqCqoA0AVAiEnBO4NcrOBgFki+p8+DECjd/akTFKLkynnKK3t9tO+ZzvEfiO7LTLbQWgHIgdy000no+R9A+ysyG9wKGkc0KywEOLEFyYVzriScqzRbcx32fpZLCVb7e/Fbh+C4duciAKl0g0pyQSfi/w+4BZkFLQxmivBnqA21SHF/uFI5wNLEOMEDxHyja3sgv+SSGZIMSFSC2LluZ3S3dF5UYbgFnRAaZbVwC4naV0tF/f3rF9AFQIhOwAOkaFreYAPE21TwjAq5St4Uwi7uzzoWqLgXMb/kUP3C35HqQUwn9STIRwyYA2K9Mu9WfG+Pz6lwb+XGfdGwDlQGhPSCYIwunIxRVAZgR7hKcrm47PrkqPELBUhhI/4+8JgIqL8lD4YoE4lG3GJnQAGC0h+D3xV1EHdc69v0UGUI+kroiM7Rf8XHddvK1qDsEB4wAw1Yzace7m2FHIgu2RfMpTOl4dADolBG38ynZz7KiFoT1yINZPtbdXWxw7cjW2R49ldDdFCtAWx45cjf+dYPwNvzrZ4pvkeMQAAAAASUVORK5CYII=</Icon><Identification></Identification></Data></ViewBox>') " & _
                    " INSERT [dbo].[ViewBox_Icons] ([GUID], [Name], [Description], [Data]) " & _
                    "VALUES (N'{FA45E1D8-501B-4A1E-8B1C-2695EE0CD2B5}', N'SOLIDWORKS Part', N'', N'<?xml version=""1.0"" encoding=""UTF-8""?><ViewBox Culture=""de-DE"" Version=""1""><Data><Guid>{FA45E1D8-501B-4A1E-8B1C-2695EE0CD2B5}</Guid><Name>SOLIDWORKS Part</Name><Description></Description><Icon>iVBORw0KGgoAAAANSUhEUgAAACAAAAAgCAYAAABzenr0AAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAJcEhZcwAADsMAAA7DAcdvqGQAAAAHdElNRQffCQINARcatYl1AAAGlElEQVRYR8VWaWxUZRT93sx0obTQBShQKIoUBCEIorIEtYqiLFWEiBqBKCCCIGjUUBQxEIwsxiAxSFB/oEhYRbBAQDTKpsgqIAqyFmjoVBCmU+w2x3vu19eU9om1P3SSMy/zzXvfOd+95977DID/FZ6L18O0GQsdAV7NnoVJE0dj1OgsDH64G+7qGa3XvlnZcpv3s17wXKwKIXFI1KWjH126+irxzsQAPpjsV8wdbfSamWmQnOSgV/dU3N1nqDzuvWdV1FiQkznu6V4e111PZeS2JdMb49n+BhsXROFyrmwenglcmQSEOgPFgUp8t6Eehg+pjxta+PS56vtXh3717eFzMnu3Rcd2DngdO8yvWPimPaVulNcHJw70w4gn0/WU87ITkfN+IuZMTcfTTzXRCEUFjF6H3udg2kijzzXN6HwNYXXYL/tBy1R7QpzJUELk9kPkaE8r4KL8zh8GBPvjwvauuuYSffpWAHs/Mgh94eDyKoOLqwUrrIAWswImJjXWZNwx5hpiF/bLfrDv65s0dNwQRzoBezujZFu6FRDqAZR+LNcpiBxvr2thIbq0LBoX17dRhHb3Qsm+dIR3BnBxnRWQsdMxzTYaE3jcZ/wJcTWEXCOgLD8NZ35sqal4a6yDknUOsMxupALKNgNXF1UKCC3xqcCy/LeBosWC2fL/Yyg+2QZ/bInRe0jeaGHA+Ec6xn+nzzgJDrm8BZTntUbZ8c4oPN5Sy4qmK17qChCzlW0VLAHOttO1y8ujUXbqHksukUH4AUlRB1w9FI9Lm+1zTooxBMk1CiKEH28BwQyUnxih+S8+n65u3iBG5H+40hYo3yNYCch/XCtcEaM+YUVEgt1EWAwiPzsIfyse2GAFtF3T1hDNc5qaqA+jjDPjOgK4SSR/HlD4HlAwWCMyeUySbkRxKoA+OJWqa0Vr4tSkWo5i3NL9PiXn6V0PLD231Mw/Od8MPzxchfjm+sjlLaD0XGsrgEQMd3CUpiTyazMNra7TA0eTdXNGgKbjPeFdASUPb3GUfOccK4Cd8d3QHDPhwvMmc2umiZsXZ8k8BQQTUZr3jCUv/8WaTkTQdFqWXJN8Rw4m6uZXllvCY8v9OLBIqifbYPJQgyHdDXpnGNzbwUGrFKPNrPHexqbh+obeEbitWyfD9skuxrBrSKuJYEr0t0QA38erAJLd383gxiYGWbcazB1k8NV4g4NTHfw2y6dY/ZJBh3QrZmDWc/D0ANH/kXFIahCFb5YloPS8GK5otBCK4VSEiGHrZQrojwoBrww0WCxlTUKX9OSCJO0JbFYFW1og+GU8gmvsvEhrZKPhKaCGCPEDigcKuXiCUSAogLW+PxZdWjtapiTNlS54fnmCkoaOPoGr5yahOPgarp4ehfCh2xHa1VD9kbvW6DPNkiVi/YcIZTUBBEU0SorWllxyOq2iAU0QSP0zEozAmTQ13YOSa+b7/CdGT8pO6JIT9FP4WHvpC9Eo3uPonmzfqUkVvcVLAEERKYlR+gAdrz1AOpxGo3S6FSW9oOQHG4XeHeV0K2QObGuAwkMZSspmxoZ0YrNf5wXnDAXTqDTvdQUQFNEkOQY5s6Xd/hSLSKhlRUokGhUdL3IkFthutG3TaKwGRqZgm6PzhAYlMQUwTWztRGFtBBAU0Tg5GjkzpUSlyXBWKLlEQ5uWRCciUaAInoxkrAyajaHeJM9xYJG0dLODyI5oBadmrQQQVUUw5OXHE2zb5Xjm2BZDRvaLQCHY9Lo9GU9L4j83xtphxWamrbqdPl8k99ZaADFg0Hg15udvyHDaJm1ZNqEHcK6pFXRC1sTlnI7cOH+xiBVifX9g+bJyWNbiHabtck4tU1AVroi1M2TznT6bfxk+igL5vdeemhsXfBaH0rPSuFgxKkDIJXWRvI4o2RFV+bLCfWsQXQ8UkZIYa0VIOnhy5IkHKEDS4Jrr91XJtqWTnKniHJEBVrInTsPPCNVJAEERDeJtddCYrogaAhgBnlzImSb2Ac4NvrLRI3UWQFBEfP36Ggl6gu8ArAZXQHBllH1RkfnBwcUuyLzzXZGnX/rivzShFwY8+oKKWJ1tS4xwPUCSot2NUHxY3hM3yTujjGeSr5AqYQtPTUnCQ1ky4GQfz81ri6oiqjYYCiDplU1+PfmyKY4SpzVJqCR2cc2GdQFFJMQnKonbYlWAnJjNicStm9evQeyixkJd4Ipwc8sRzdZ8c6t6f0vswnOxLqCITrf0UgE89T8Ru/Bc/O8A8xeNLhP6wnIWQQAAAABJRU5ErkJggg==</Icon><Identification></Identification></Data></ViewBox>') " & _
                    " INSERT [dbo].[ViewBox_Icons] ([GUID], [Name], [Description], [Data]) " & _
                    "VALUES (N'{20B4DB25-69C2-43D6-8408-0A778C7A440C}', N'SOLIDWORKS Drawing', N'', N'<?xml version=""1.0"" encoding=""UTF-8""?><ViewBox Culture=""de-DE"" Version=""1""><Data><Guid>{20B4DB25-69C2-43D6-8408-0A778C7A440C}</Guid><Name>SOLIDWORKS Drawing</Name><Description></Description><Icon>iVBORw0KGgoAAAANSUhEUgAAABAAAAAQCAYAAAAf8/9hAAAAAXNSR0IArs4c6QAAAARnQU1BAACxjwv8YQUAAAAJcEhZcwAACxIAAAsSAdLdfvwAAAAHdElNRQfgCRoOGQaQ2UWPAAACLElEQVQ4T6WTzW8SQRjGpwZcQBL14AHp2l3WZb8XiJVQ+4eZePE/aOKpF2NM/Lg3aSKxmugFeyACS2BZrBcDEgJIOJBwEB5nZilGPfg1yZOdvLPPb9555x3y3yORSCCXy8F13b8S8zAvKRaLWCwWqNfrqNVqv6jZbGI+n6PVam1i7F/mYV4OaDQaSCYjcJwIpVOxr34RpnwFYvo6X9c0FbpG/9EjSF6K8NgGwIi2TTCbEbob1XgL8/pVfHyyByeb5uuuk0HjNIHZ+wtwVMJjPwA0jSAICM6Y3sRx9mwP7+7HYWauhRsYN/HqoITOQQJ66icAO58kifQIIt2JyqIyZNhZEYV8jq/v79+BpclwtBuQdkQe2wBWqxWGwyH6/T4ns0J5nofBYIDRaMQL1m63N0Vk6vV6yOfzIeB8BEEARZFgmins7t7CeDzm8el0ilKpBN2woFkuVMOhcxOxWOx7BpPJBJVKBbouoFwmMIw0ut0uN7MsTMvG4dMjPHhRw73Hpzh89ByyLIcAlp6iyNS8jUJhC16dQBIFmOoOz4T1gqIoyKgaFNOFlHWg0LlwngE7t0qvplolaDUIvnhxeA9LOLkbhSGvb8G2cXRchu934Hc6eFv7AI3COCBspGjYSOsmcpXLMLejtJFSHMDa1/cDfF2u0Jut8PozoOZuh4DftTK7jRDQoeYlXn5a4qTqQ6OF/KPHZFkWr7im6zBsF7Lh0hpkIQgC1m/yXwch3wBmxQrr7cHInwAAAABJRU5ErkJggg==</Icon><Identification></Identification></Data></ViewBox>')" & _
                    "END "

                ' A primary key clash on any of the three inserts comes back as an error, and the
                ' version stays at 0.0.0.0.
                sqlUtil.Execute(sqlQuery, _sqlError)

                ' This is the last check before the version is raised. Past it, every statement in
                ' the creation block has succeeded in this call, either by doing its work or by
                ' finding it already done.
                If Not _sqlError Is Nothing Then
                    ' The error usually comes from a key clash or from a missing ViewBox_Icons
                    ' table that the SELECT COUNT reads.
                    returnError = _sqlError
                    Return version
                End If

                ' Set only after every statement in the creation block has succeeded. The block
                ' below then runs in this same call.
                version = New Version("1.0.0.0")
            End If

            '3. Table updaten
            If version.Equals(New Version("1.0.0.0")) Then
                ' A separate variable from the one in the first block, because each Dim is scoped
                ' to its own If. On a fresh database both blocks run and each uses its own.
                Dim sqlQuery As String

                ' COLUMNPROPERTY returns NULL when the column does not exist, so running this
                ' again after a success is a no-op. It also returns NULL when ViewBox_Connected
                ' itself is missing. In that case the ALTER fails and the error is returned with
                ' the version still at 1.0.0.0.
                sqlQuery = "If COLUMNPROPERTY(OBJECT_ID(N'ViewBox_Connected'), 'SOLROTIASource', 'ColumnId') IS NULL " & _
                    "    BEGIN " & _
                    "       ALTER TABLE ViewBox_Connected " & _
                    "           ADD [SOLROTIASource] [varchar](255) NULL " & _
                    "    END "

                ' This is the only step for version 1.0.0.0. Further migrations follow the same
                ' pattern: check the exact version, run guarded SQL, then raise the version.
                sqlUtil.Execute(sqlQuery, _sqlError)

                If Not _sqlError Is Nothing Then
                    ' Hands the ALTER's exception to the caller.
                    returnError = _sqlError
                    Return version
                End If

                version = New Version("1.0.0.1")
            End If

            ' A returned version lower than expected with returnError set means the remaining
            ' steps still have to run on the next call.
            Return version
        End Function

    End Class

End Namespace
