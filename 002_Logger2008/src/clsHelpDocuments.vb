' Builds the application's HTML help pages, one public method per page, each writing its page into
' the Help folder of the current language. Every page method starts with AddHeader, which resets
' the shared StringBuilder doc and the PendingDocs queue, appends content through the add and get
' helpers, and ends with SaveHtmlFile, which closes the markup and writes the file. When getHREF
' links to a page whose file is not yet in the language folder, it queues that page's name. After
' writing the current page, SaveHtmlFile calls the matching page method by name, so building one
' page also builds every unbuilt page reachable from it. Text goes through gTR for translation,
' and § marks pieces that are translated separately.
Imports Logger2008.PublicDictionariesListsObjects
Imports System.Text

''' <summary>
''' Holds one page under construction at a time. doc and PendingDocs belong to whichever page method
''' last called AddHeader, and the only nesting is the late-bound calls that SaveHtmlFile makes
''' after the outer page is already on disk.
''' </summary>
Public Class clsHelpDocuments
    ''' <summary>
    ''' HTML of the page being built. AddHeader replaces it and SaveHtmlFile writes it out, so
    ''' anything appended between SaveHtmlFile and the next AddHeader is never saved.
    ''' </summary>
    Dim doc As StringBuilder
    ''' <summary>
    ''' Base names of linked pages that had no file when the link was made, in link order. A target
    ''' linked twice on one page is queued twice. AddHeader replaces this list rather than clearing
    ''' it, which is what lets SaveHtmlFile keep walking the old list while nested page methods fill
    ''' their own.
    ''' </summary>
    Dim PendingDocs As New List(Of String)
    ''' <summary>
    ''' Cell separator for composing table rows, because addTable splits each row on tabs. Several
    ''' methods declare a local t that hides this field.
    ''' </summary>
    Dim t As String = vbTab
    ''' <summary>
    ''' Each page method has the same shape: AddHeader with the title, content helpers, then
    ''' SaveHtmlFile with the file name. The method name is the file name with spaces turned into
    ''' underscores, and SaveHtmlFile relies on that to call a queued page.
    ''' </summary>
    Sub Introduction()
        AddHeader("Introduction")

        addPara({"The left part of the Help Window is the list of contents in the form of a Tree.", _
                 "Click on any item in the tree to display the contents in the browser to the right."})

        addPara({"You can also use the arrows on top to navigate."})

        ' The image cell and the explanation cell are split by t, and addTable translates no
        ' column because getPara has already translated its items. In "(§Keyboard: left/right
        ' arrow§)" the parentheses are single non-letter pieces that pass untranslated, while the
        ' words between them go through gTR.
        addTable({getIMG("Help Navigation.jpg") & t & _
                  getPara({"Green arrows: history", _
                           "(§Keyboard: left/right arrow§)", _
                           "<br/>", _
                           "Blue arrows: documents in order", _
                           "(§Keyboard: Ctrl + left/right arrow§)" _
                          })
                 },
                "cellpadding='5'", {}, False)

        ' When the Introduction node is missing from the help tree or has no children,
        ' getChildLinks returns Nothing and the array overload of addPara writes no paragraph at
        ' all.
        addPara(getChildLinks("Introduction"))
        SaveHtmlFile("Introduction")
    End Sub

    Sub Nomenclature()
        AddHeader("Nomenclature")
        addPara("Terminology of frequent use in Dralalia Logger")
        ' Columns 1 to 3 are translated, and the first row becomes translated header cells. Rows
        ' need not match the header width: the last row has one cell. In the Accessory row, §
        ' splits the text so each accessory name is looked up alone, while ", " and "&nbsp;" pass
        ' unchanged.
        addTable({"Nomenclature" & t & "Description" & t & "Found-found", _
                   "Machine-machine" & t & "The treatment machine for which production is logged", _
                   "Basket" & t & "The support that carries the parts to be treated and which is designed so that a robot can take or deposit the basket", _
                   "Position" & t & "Also called Basket Position, any position in which a basket can be deposited, eg Tank, Hot Air Dryer, Loading, Unloading, etc", _
                   "Accessory" & t & "Elements that can be activated by means of an output, eg§&nbsp;§ultrasounds§, §infrared§, §pump§, §skim ramp§, §spray ramp§, §agitation§, §lamp§, §etc", _
                   "Visit" & t & "A new visit is started when a basket enters a position and is finished when basket is taken out.", _
                   "Robot" & t & "A robot move the baskets from one position to another" & t & "On a rail structure above the positions in the machine", _
                   "External Liftout" & t & "A robot that moves only in vertical direction on a position" & t & "On served position", _
                   "Session" & t & "A new session is started at login of an operator", _
                   "PC" & t & "The computer dedicated to the machine on which Logger is installed." & t & "Near the main electrical cabinet", _
                   "IPU" & t & "Programming Unit for a Robot with keyboard and microdisplay" & t & "Mounted in the main electrical cabinet", _
                   "DPU" & t & "Data Processing Unit with touch screen" & t & "Mounted in the main electrical cabinet", _
                   "LCI" & t & "Logic Command Interface" & t & "Mounted anywhere in the machine", _
                   "LOU" & t & "Programming Unit for External Liftout with keyboard and microdisplay" & t & "Often mounted in the vicinity of the served position", _
                   "IOs-IOs" & t & "Inputs (for reading) and Outputs (for activation)", _
                   "Flags" & t & "Boolean (true or false) indicators that can be shared between IPUs", _
                   "USB device" & t & "The black device that communicates with the machine through a USB-port on the computer" & t & getHREF("Logger2008.htm#licence", "Usb Device"), _
                   "Window" & t & "A form used in the application to present information and choices for the user", _
                   "Logic wire"
                  },
                "cellpadding='5' cols='40%;50%;10%'",
                {1, 2, 3}, True)

        SaveHtmlFile("Nomenclature")
    End Sub
    Sub Dralalia_System()
        AddHeader("Dralalia System")
        ' The icon is built with para False so it stays inline in the first table cell beside the
        ' executable name. No column is translated, so the file name appears as written.
        addTable({getIMG("FS.ico", , , False) & vbTab & "Dralalia_System.exe"}, "cellpadding='4px'", {}, False)
        addPara({"Dralalia System is an application to parameterize, configure and diagnose a Dralalia Installation.", _
                "The electrical project is exported from Autocad to a file with the extension dxx.", _
                "The dxx-file is imported into Dralalia System which produces an fsp-file.", _
                "This file contains all the logical blocks, connections and parameters for the machine.", _
                "Based on the fsp-file, Dralalia System can send the configuration to the DPU, IPU- and LCI-units."})

        SaveHtmlFile("Dralalia System")
    End Sub

    Sub Project_2008()
        AddHeader("Project 2008")
        addTable({getIMG("Dralalia2008.ico", , , False) & vbTab & "Project2008.exe"}, "cellpadding='4px'", {}, False)
        ' The link returned by getHREF sits in the item array, and GetTranslatedSplit passes it
        ' through untouched because it starts with "<a href". Its text was already translated
        ' inside getHREF.
        addPara({"This application serves to define the structure of a Dralalia Treatment machine.", _
        "The structure is saved as an XML-arborescence in a file with the extension 'cmgx'.", _
        "It is this file that needs to be opened in Dralalia Logger.", _
        getHREF("mnuOpen.htm", "Open cmgx")})

        addPara({"Dralalia Project permits to add accessories and connect them to IOs,", _
        "time parameters for residence time, activation of accessories, etc can be defined,", _
        "and finally, the program for the robots and external liftouts can be produced."})

        addPara({"The program is saved as an XML-arborescence in a file with the extension 'cmex'.", _
        "The program can be further refined in the Dralalia TR2008 application.", _
        getHREF("TR 2008.htm", "TR 2008")})

        addPara({"For more information about Project 2008, please start the application and click menu 'Help'."})
        SaveHtmlFile("Project 2008")
    End Sub

    Sub TR_2008()
        AddHeader("TR 2008")
        addTable({getIMG("TR2008.ico", , , False) & vbTab & "TR2008.exe"}, "cellpadding='4px'", {}, False)
        ' Project 2008 and TR 2008 link to each other. Whichever is built first is already on disk
        ' when the other is built, so the back link is not queued and the two pages do not rebuild
        ' each other endlessly.
        addPara({"This application serves to refine the program created by Dralalia Project 2008.", _
        "The program is saved as an XML-arborescence in a file with the extension 'cmex'.", _
        getHREF("Project 2008.htm", "Project 2008")})

        addPara({"TR 2008 is used to transfer a finished program to the IPU of each robot and external liftout.", _
        "It can also receive the contents of any IPU, to be saved for backup purposes."})

        addPara({"For more information about TR 2008, please start the application and click menu 'Help'."})
        SaveHtmlFile("TR 2008")
    End Sub


    Sub FDA_21_CFR_Part_11_Compliance()
        AddHeader("FDA 21 CFR Part 11 Compliance")
        addPara("In order to comply with the 21 CFR Part 11 recommendations from FDA, the Logger application makes special emphasis on the following topics.")
        ' An ordered, translated list of in-page links. Each href names an anchor set further down
        ' by the third argument of addPara; for example, "#security" matches the heading made with
        ' anchor "security". Links starting with "#" are never queued.
        addList({getHREF("#reliability", "Reliability"), _
        getHREF("#security", "Security"), _
        getHREF("#integrity", "Data Integrity"), _
        getHREF("#documents", "Electronic Documents"), _
        getHREF("#stamps", "Time Stamps"), _
        getHREF("#audits", "Track of Data Modifications"), _
        getHREF("#system", "Track of System Modifications"), _
        getHREF("#training", "Training"), _
        getHREF("#documentation", "Documentation")})

        ' The string overload of addPara translates the whole heading with gTR and places a named
        ' anchor inside a paragraph of class Heading.
        addPara("Reliability", "Heading", "reliability")
        addPara("Thorough validation of the application is always performed when introducing modifications.")

        addPara("Security", "Heading", "security")
        addPara({"Many operations and settings are protected by password, known only by the supervisor.", _
        "Operators must login at the start of logger or change of shift.", _
        "It is the customer's responsibility to ensure that only authorized individuals can use the system on the dedicated computer."})

        addPara("Data Integrity", "Heading", "integrity")
        addPara({"The database is protected by a strong password known only by Dralalia.", _
        "The database is encrypted so that it cannot be read by text editors.", _
        "The database is hidden to avoid being tampered with by mistake.", _
        "It is the customer's responsibility to perform backup of the working database on another media."})

        addPara("Electronic Documents", "Heading", "documents")
        addPara("Logger generates accurate and immutable documents that reflect the registered data in the form of basket reports.")

        addPara("Time Stamps", "Heading", "stamps")
        addPara({"Time integrity is important.", _
        "The dedicated computer must be configured to synchronize its system clock with an atomic clock.", _
        "Users are not allowed to modify the system date and time."})

        addPara("Track of Data Modifications", "Heading", "audits")
        addPara({"No modifications are allowed to data registered in the Logger database.", _
        "The database is protected by password known only by Dralalia.", _
        "Therefore no audit trails are necessary."})

        addPara("Track of System Modifications", "Heading", "system")
        addPara({"Any modification of the Logger system is documented.", _
        "This documentation is kept at Dralalia and can be obtained at request."})

        addPara("Training", "Heading", "training")
        addPara({"Dralalia offers training for authorized individuals that will operate the system.", _
        "Training courses are preferably at held at the customer facility but can also can be held at any Dralalia subsidiary."})

        addPara("Documentation", "Heading", "documentation")

        SaveHtmlFile("FDA 21 CFR Part 11 Compliance")
    End Sub

    Sub Computer_Administrator()
        AddHeader("Computer Administrator")
        addPara({"The following are recommendations that can be implemented by the computer administrator.", _
            "In order to comply with the 21 CFR Part 11 recommendations from FDA,", _
            "these recommendations become obligatory."})

        ' In "Supervisor setting§:§&nbsp;§Enforce use of supervisor password", the ":" is a single
        ' non-letter character and "&nbsp;" is on the exception list, so only the two phrases are
        ' translated.
        addList({"The computer must be dedicated to the Machine only.", _
                "Installation of Logger must be verified by a Dralalia technician.", _
                "Supervisor setting§:§&nbsp;§Enforce use of supervisor password", _
                "Supervisor setting§:§&nbsp;§Operator must make login", _
                "Hidden files (databases) should not be visible on the dedicated computer.", _
                "The dedicated computer must be configured to synchronize its system clock with an atomic clock.", _
                "Users are not allowed to modify the system date and time."
                })

        SaveHtmlFile("Computer Administrator")

    End Sub

    Sub DataBases()
        AddHeader("DataBases")
        Dim s As String
        ' In-page links to the three headings created later with anchors "structure", "data" and
        ' "queries".
        addList({getHREF("#structure", "Structure"), _
        getHREF("#data", "How Data are Created and Saved"), _
        getHREF("#queries", "Queries")})

        addPara("Dralalia Logger databases have the extension *.mdb.")
        addPara("Dralalia Logger works with two databases:")
        ' The third argument False gives a bulleted list. The pieces " (" and ")" around "Located
        ' in the application path" are excepted, so only the file name and the phrase are looked
        ' up.
        addList({"Logger 2008.mdb§ (§Located in the application path§)", _
        "Logger.mdb"}, , False)

        addPara({"The databases can be opened with Access (included in Microsoft Office Professional).", _
        "By default, the databases are password protected.", _
        "You can change or remove the password."})

        addPara({"Logger 2008.mdb serves as the template for creating a new Logger.mdb (working database).", _
        "Logger.mdb will be named as your Installation name, eg My First Installation.mdb."})
        addPara("This database is created as a copy of Logger 2008.mdb whenever creating a new installation.")

        addPara("Structure", "Heading", "structure")
        addIMG("Database Structure.gif", "Database Structure")

        addPara("How Data are Created and Saved", "Heading", "data")

        addPara({"When an operator presses Start Logger and logging starts, a new Session is created.", _
                "During the session different events create new data objects.", _
                "Examples§:"})

        ' In items such as "value§ - §creates a new alarm", the " - " piece trims to one character
        ' and is kept as is, while the two phrases around it are translated separately.
        addList({"A basket is detected on a Loading position - creates a new basket.", _
                "A basket is put in a position - creates a new visit.", _
                "The operator clicks on the Intervention menu - creates a new Intervention.", _
                "An instrument reports an off range value§ - §creates a new alarm.", _
                "A maintenance becomes due§ - §creates a new alarm.", _
                "Baskets and their corresponding visits are saved whenever the basket is put on an unloading position.", _
                "Alarms are continuously saved.", _
                "Interventions are saved as they are defined."})


        addPara("Queries", "Heading", "queries")
        addPara("The most important queries for data mining in the Logger database are already included in Dralalia Logger.")
        ' addHREF appends the link as a bare line. If the Baskets Analyzer page is not built yet,
        ' it is queued and built after this page is saved.
        addHREF("Baskets Analyzer.htm", "The Baskets Analyzer")
        addPara("This does not exclude that you might want to prepare your own, more refined, queries based on the structure described above.")

        addPara("A query like this one is easily constructed in the Access 2000 Query design interface:")
        addIMG("Query Example.gif")

        addPara("The produced SQL string looks like this:")
        s = "SELECT Baskets.*, Baskets.Barcode FROM ((Operators INNER JOIN [Session] ON Operators.Operator = Session.OperatorOpening) INNER JOIN Baskets ON Session.Counter = Baskets.SessionID) INNER JOIN Visits ON Baskets.Counter = Visits.BasketID WHERE Baskets.Barcode Like '????###AB';"
        ' The SQL is shown verbatim. The string overload with translate False skips gTR, and the
        ' span gives it a fixed-width font.
        addPara("<span style='font-family:Courier New;color:navy'>" & s & "</span>", "Line", , False)

        SaveHtmlFile("DataBases")
    End Sub

    Sub Barcode_Reader()
        AddHeader("Barcode Reader")
        addPara("General Use", "Heading")
        addPara({"A manufacturing company normally has its own bar code system for internal management of product batches.", _
        "The bar codes can also be used to identify the basket code and consequently the correct cleaning program to perform on the basket.", _
        "In order to implement basket code recognition for the bar codes we must answer the following:"})
        ' The third argument False gives a bulleted list. In the fifth item, § splits the
        ' sentence, the "<br />" and the link, so the sentence is translated and the link piece
        ' passes untouched because it starts with "<a href".
        addList({"The Bar code Symbology and how the bar code is used", _
        "Will the bar code be read when the basket arrives at a predefined position?§&nbsp;§(fixed Scanner)§<br />§Where and how will the label be attached on the basket?", _
        "Will the bar codes be read for a batch of baskets?§&nbsp;§(portable Scanner, cable or cordless)", _
        "Is there space available in the bar code (two free numeric characters) to accomodate the basket code = cleaning program?", _
        "If no space for basket code is available, is it then possible to create associations?§<br />§" & getHREF("Barcode Associations.htm", "Barcode Associations"), _
        "Any particular preferences for make/type of barcode scanner."}, , False)

        addPara("Settings", "Heading")
        addHREF("Setting_Barcode.htm", "Barcode")

        addPara("Read More", "Heading")
        ' The "<br />" delimiter after each link puts one link per line. "Barcode
        ' Associations.htm" is also linked in the list above, so when its file is missing it is
        ' queued twice and that page is generated twice.
        addHREF("Barcode Symbologies and Label Standards.htm", "Barcode Symbologies and Label Standards", "<br />")
        addHREF("Type of Reader.htm", "Type of Reader", "<br />")
        addHREF("Program from Bar Code.htm", "Program from Bar Code", "<br />")
        addHREF("Barcode Associations.htm", "Barcode Associations", "<br />")

        SaveHtmlFile("Barcode Reader")
    End Sub

    Sub Barcode_Symbologies_and_Label_Standards()
        AddHeader("Barcode Symbologies and Label Standards")
        addPara({"A Barcode Symbology defines the technical details of a particular type of barcode:", _
        "the width of the bars, character set, method of encoding, checksum specifications, etc."})

        ' These headings use translate False, so they appear in the source language whatever
        ' language is current.
        addPara("Numeric-only barcodes", "Heading", , False)
        ' No column is translated: symbology names and descriptions are output as written, two
        ' cells per row.
        addTable({"EAN-13" & t & "European Article Numbering international retail product code", _
                  "EAN-8" & t & "Compressed version of EAN code for use on small products", _
                  "UPC-A" & t & "Universal product code seen on almost all retail products in the USA and Canada", _
                  "UPC-E" & t & "Compressed version of UPC code for use on small products", _
                  "Code11" & t & "Used primarily for labeling telecommunications equipment", _
                  "Interleaved 2 of 5" & t & "Compact numeric code, widely used in industry, air cargo, other applications", _
                  "Industrial 2 of 5" & t & "Older code not in common use", _
                  "Standard 2 of 5" & t & "Older code not in common use", _
                  "Codabar" & t & "Older code often used in library systems, sometimes in blood banks", _
                  "Plessey" & t & "Older code commonly used for retail shelf marking", _
                  "MSI" & t & "Variation of the Plessey code commonly used in USA", _
                  "PostNet" & t & "Used by U.S. Postal Service for automated mail sorting"
                 },
                "cellpadding='2'", {}, False)

        addPara("Alphanumeric bar codes", "Heading", , False)
        addTable({"Code 39" & t & "General-purpose code in very wide use world-wide", _
        "Code 93" & t & "Compact code similar to Code 39", _
        "Code 128" & t & "Very capable code, excellent density, high reliability; in very wide use world-wide", _
        "LOGMARS" & t & "Same as Code 39, this is the U.S. Government specification" _
        },
                "cellpadding='2'", {}, False)

        addPara("2-Dimensional bar codes", "Heading", , False)
        ' Rows without a tab, such as "Data Code", produce single-cell rows.
        addTable({"PDF417" & t & "Excellent for encoding large amounts of data", _
        "DataMatrix" & t & "Can hold large amounts of data, especially suited for making very small codes", _
        "Maxicode" & t & "Fixed length, used by United Parcel Service for automated package sorting", _
        "QR Code" & t & "Used for material control and order confirmation", _
        "Data Code", _
        "Code 49", _
        "16K"
        },
                "cellpadding='2'", {}, False)

        addPara("Industry Standards for Barcodes and Labels", "Heading", , False)
        addTable({"ISSN and the SISAC Barcode" & t & "International Standard Serial Numbering", _
        "Bookland EAN" & t & "encodes ISBN numbers, used internationally to mark books", _
        "OPC" & t & "Optical Industry Association barcode for marking retail optical products", _
        "UPCShipping Container Symbol" & t & "ITF-14", _
        "Co-Operative labels" & t & "Located under software"
        },
                "cellpadding='2'", {}, False)

        addPara("References", "Heading")
        ' The reference links pass translate False, so their text is shown exactly as written. The
        ' "<br />" delimiter stacks them one per line.
        addHREF("http://www.idautomation.com/barcoding4beginners.html", "Barcode for Beginners", "<br />", False)
        addHREF("http://www.makebarcode.com/specs/speclist.html", "The Barcode Software Center", "<br />", False)
        addHREF("http://www.barcodefaq.com/best-to-use.html", "BarcodeFAQ.com", "<br />", False)
        addHREF("http://www.pcbarcode.com/index.html", "Worth Data UK (manufacturer)", "<br />", False)
        addHREF("http://www.barcode-barcode.com", "Barcode Scanners pmi (manufacturer)", "<br />", False)

        SaveHtmlFile("Barcode Symbologies and Label Standards")
    End Sub


    Sub Type_of_Reader()
        AddHeader("Type of Reader")
        addPara("There are two types of bar code readers that can be connected to an RS 232 serial port:")
        ' The "§<br />§" split keeps the line break out of gTR and lets the two sentences of the
        ' item be translated separately.
        addList({"Fixed (also called Laser)§<br />§For the Fixed reader it is the robot that commands the lecture, at the proper moment.", _
        "Manual (the operator manually reads the label)"})

        addPara({"In industry, the recommended type is Fixed.", _
        "The baskets must have the label at a specific physical position.", _
        "The bar code reader is mounted so that the label can be read when the basket is positioned in front of it.", _
        "The Manual reader can be used for instance when a batch of baskets can use the same label for each basket.", _
        "Only when a new batch arrives a new label has to be read."})
        SaveHtmlFile("Type of Reader")
    End Sub

    ''' <summary>
    ''' This page holds only the title block. It is still written, so later links to it find the
    ''' file and stop queueing it.
    ''' </summary>
    Sub Program_from_Bar_Code()
        AddHeader("Program from Bar Code")
        SaveHtmlFile("Program from Bar Code")
    End Sub
    Sub Barcode_Associations()
        Dim x As String
        Dim s As New StringBuilder
        AddHeader("Barcode Associations")

        addHREF("#messages", "Possible Messages")
        ' The heading is assembled from three separately translated words. Each " - " piece trims
        ' to one character and is left untranslated; getPara adds a space before each item.
        addPara({"Setting§ - ", "Barcode§ - ", "Label Associations"}, "Heading")

        ' Phrases are bare lines with no paragraph, so the browser joins "Settings", the
        ' untranslated " - " and the link into one line of text.
        addPhrase("Settings")
        addPhrase(" - ", , False)
        addHREF("Setting_Barcode.htm", "Label Associations")


        addPara({"If the setting is active, a file named 'LabelAssociations.xml' will be produced if it does not already exist.", _
        "This file has the following initial content.", _
        "Open the file with Notepad or an XML-editor to edit the keys associated to specific program numbers."})

        ' x first holds the path of the XML file inside the current language folder, and is later
        ' reused for the file's text.
        x = gAppPath & "\Help\" & CurrentLanguage & "\LabelAssociations.xml"
        ' The file is created on first use, so the page has content to show. If it already exists,
        ' its current content, with any user edits, is shown instead.
        If Not fso.FileExists(x) Then
            Call basBarcodeAssociations.ProduceAssociationsFile(x)
        End If

        ' Each branch below closes the reader itself; the non-empty branch does so right after
        ' reading the whole text.
        Dim u As New IO.StreamReader(x)
        If Not u.EndOfStream Then
            Dim b As String
            Dim y As String
            x = u.ReadToEnd
            u.Close()

            ' Removing LF and then splitting on CR turns CRLF line endings into one array entry
            ' per line. Text with LF-only endings would stay a single entry.
            x = Replace(x, vbLf, "") 'chr(10) = linefeed
            b = "&nbsp;&nbsp;&nbsp;"
            Dim w() As String = Split(x, vbCr)
            For i = 0 To w.Length - 1
                y = w(i)
                ' Original indentation is dropped and rebuilt with &nbsp;, since HTML collapses
                ' ordinary spaces.
                y = y.Trim
                ' The indentation tests run on the raw tag text before escaping, because escaped
                ' lines begin with "&lt;" and would no longer match. For example, "
                ' <AlphaNumeric>" trims to "<AlphaNumeric>", gains six &nbsp;, then becomes
                ' "&lt;AlphaNumeric&gt;".
                If (y.StartsWith("<Program") OrElse y.StartsWith("</Program")) Then
                    y = b & y
                ElseIf (y.StartsWith("<Instructions") OrElse y.StartsWith("</Instructions")) Then
                    y = b & y
                ElseIf y.StartsWith("<AlphaNumeric") Then
                    y = b & b & y
                End If
                ' Escaping < and > makes the browser show the XML tags as text instead of parsing
                ' them as markup.
                y = Replace(y, "<", "&lt;")
                y = Replace(y, ">", "&gt;")
                ' Every line is prefixed with a break, so the first shown line is preceded by one
                ' as well.
                s.AppendLine("<br />" & y)
            Next
            ' Passed with translate False because the XML must appear exactly; the string overload
            ' would otherwise run the whole block through gTR as one key.
            addPara(s.ToString, "Line", , False)
        Else
            u.Close()
        End If

        ' This heading is the target of the "#messages" link added at the top of the page.
        addPara("Possible messages", "Heading", "messages")

        addIMG("Undefined Programs.jpg")
        addIMG("Skipped Programs.jpg")
        addIMG("Edit File.jpg")
        addIMG("Program defined.jpg")

        SaveHtmlFile("Barcode Associations")
    End Sub

    Sub Main_Window()
        AddHeader("Main Window")

        ' Child links of the Main Window node come first, ahead of the explanatory paragraphs and
        ' the screenshot.
        addPara(getChildLinks("Main Window"))

        addPara({"Different actions can be started from the menu bar (on top) and the toolbar (under the menu bar)."})

        addPara({"The left part contains the structure of the machine.", "Right-click on any element to show the popup menu."})

        addPara({"The right part shows baskets in different positions during Logging."})
        addIMG("Main.jpg")
        SaveHtmlFile("Main Window")
    End Sub

    Sub File()
        AddHeader("File")
        ' addMenus lists the File menu's items as links beside its screenshot. For mnuFile it
        ' stops at the first item whose text begins with "1".
        addMenus(frmLogger.mnuFile, "mnuFile.jpg")
        SaveHtmlFile("File")
    End Sub

    Sub Open_cmgx()
        ' The second argument names a PNG in the Help folder that AddHeader shows beside the
        ' title, but only if that file exists.
        AddHeader("Open cmgx", "Open cmgx")
        ' The shortcut line is appended as bare text after the header table, outside any
        ' paragraph. Only the word "Shortcut" is translated; the key combination is literal.
        doc.AppendLine(gTR("Shortcut") & " = Ctrl+O")
        ' Appends the warning paragraph that links to the supervisor settings page.
        addSupervisorText()
        SaveHtmlFile("Open cmgx")
    End Sub

    Sub Login_Operator()
        AddHeader("Login Operator")
        SaveHtmlFile("Login Operator")
    End Sub

    Sub Operators()
        AddHeader("Operators")
        SaveHtmlFile("Operators")
    End Sub

    Sub Supervisor_Password()
        AddHeader("Supervisor Password")
        ' Raw image tags outside any paragraph, separated by an empty paragraph. Their alt text is
        ' empty and is not translated.
        doc.AppendLine("<img src='Supervisor Password.jpg' alt=''/>")
        doc.AppendLine("<p></p>")
        doc.AppendLine("<img src='Supervisor Password Readable.jpg' alt=''/>")
        SaveHtmlFile("Supervisor Password")
    End Sub

    Sub Close()
        AddHeader("Close", "Close")
        doc.AppendLine(gTR("Shortcut") & " = Alt+C")
        SaveHtmlFile("Close")
    End Sub

    Sub Languages()
        AddHeader("Languages")
        addIMG("mnuLanguages.jpg")
        ' The whole sentence is translated as one key with gTR and then wrapped in a paragraph by
        ' hand.
        doc.AppendLine("<p>" & gTR("Select language for user interface and reports.") & "</p>")
        SaveHtmlFile("Languages")
    End Sub

    Sub Enable_Licence()
        AddHeader("Enable Licence")
        addPara("The following image shows the About window when no licence is present.")
        addIMG("About No Licence.jpg")

        ' The string overload gives the paragraph the class Warning, with no anchor.
        addPara("Find the following file and send it to Dralalia to obtain your Dralalia Logger Licence:", "Warning")
        ' The path is shown untranslated, followed by a raw break, and the next phrase is
        ' translated and continues on the following line.
        addPhrase("\Dralalia 2009\Logger License Application.txt", , False)
        addPhrase("<br/>", , False)
        addPhrase("Once obtained, use this menu to enter the Licence key")
        addIMG("Enter Licence Key.jpg")

        addPara("The following image shows the About window when licence is present.")
        addIMG("About.jpg")

        SaveHtmlFile("Enable Licence")
    End Sub

    Sub Check_USB()
        AddHeader("Check USB", "Check USB")
        SaveHtmlFile("Check USB")
    End Sub

    Sub Start_Logger()
        AddHeader("Start Logger", "Start Logger")
        doc.AppendLine(gTR("Shortcut") & " = Ctrl+R")
        addList({getHREF("#messages", "Possible Messages"), _
        getHREF("#checks", "Checks before starting")})


        addPara("Checks before starting", "Heading", "checks")
        ' An empty array yields an empty paragraph under the heading, because getPara emits only
        ' the opening and closing tags.
        addPara(New String() {})
        addPara("Possible messages", "Heading", "messages")

        addIMG("MustReadParametersMessage.jpg")
        addIMG("AskToContinueAnywayMessage.jpg")
        addIMG("CouldNotStartNewSessionMessage.jpg")
        addIMG("OperatorMustBeLoggedInMessage.jpg")
        addIMG("RemovedSubscriptionsMessage.jpg")

        SaveHtmlFile("Start Logger")
    End Sub

    Sub Stop_Logger()
        AddHeader("Stop Logger", "Stop Logger")
        doc.AppendLine(gTR("Shortcut") & " = Ctrl+E")
        ' The link goes through the string overload with translate False, because getHREF has
        ' already translated its text.
        addPara(getHREF("#messages", "Possible Messages"), , , False)
        addPara("Possible messages", "Heading", "messages")
        SaveHtmlFile("Stop Logger")
    End Sub

    Sub Refresh_Subscriptions()
        AddHeader("Refresh Subscriptions")
        SaveHtmlFile("Refresh Subscriptions")
    End Sub

    Sub Instruments()
        AddHeader("Instruments", "Instruments")
        doc.AppendLine(gTR("Shortcut") & " = Ctrl+I")
        SaveHtmlFile("Instruments")
    End Sub

    Sub View()
        AddHeader("View")
        addMenus(frmLogger.mnuView, "mnuView.jpg")
        SaveHtmlFile("View")
    End Sub

    Sub Expand_All()
        AddHeader("Expand All")
        doc.AppendLine(gTR("Shortcut") & " = Ctrl+A")
        addIMG("Expanded Tree.jpg")
        SaveHtmlFile("Expand All")
    End Sub

    Sub Collapse_All()
        AddHeader("Collapse All")
        doc.AppendLine(gTR("Shortcut") & " = Ctrl+Q")
        addIMG("Collapsed Tree.jpg")
        SaveHtmlFile("Collapse All")
    End Sub

    Sub Toolbar()
        AddHeader("Toolbar")
        doc.AppendLine(gTR("Shortcut") & " = Ctrl+T")
        SaveHtmlFile("Toolbar")
    End Sub

    Sub Show_Text()
        AddHeader("Show Text")
        ' Shows the toolbar with and without text. The Tool bar page links here as the way to
        ' remove the vertical text.
        addIMG("Tool Bar.jpg")
        addIMG("Tool Bar No Text.jpg")
        SaveHtmlFile("Show Text")
    End Sub

    Sub Refresh_Tree_Text()
        AddHeader("Refresh Tree Text")
        SaveHtmlFile("Refresh Tree Text")
    End Sub

    Sub Reports()
        AddHeader("Reports")
        addMenus(frmLogger.mnuReports, "mnuReports.jpg")
        SaveHtmlFile("Reports")
    End Sub

    Sub Other_relevant_Dralalia_Software_Applications()
        AddHeader("Other relevant Dralalia Software Applications")
        addPara("The following listing shows important files for Dralalia Logger and your Dralalia installation.")
        ' The header row is translated as a whole, while data rows have no translated column,
        ' because file names, extensions and executables are literal and the Note links are
        ' already translated. In "File Name§ *§" the " *" piece trims to one character and stays
        ' as is.
        addTable({"File Name§ *§" & t & "Extension" & t & "Applications" & t & "Note" & t & "Icon", _
                       "MyInstallation.cmgx" & t & "cmgx" & t & "Logger2008.exe" & t & getHREF("Logger2008.htm", "Dralalia Logger") & t & getIMG("Logger.ico"), _
                       "MyInstallation.cmgx" & t & "cmgx" & t & "Project2008.exe" & t & getHREF("Project 2008.htm", "Project 2008") & t & getIMG("Dralalia2008.ico"), _
                       "MyInstallation.cmex" & t & "cmex" & t & "TR2008.exe" & t & getHREF("TR 2008.htm", "TR 2008") & t & getIMG("TR2008.ico"), _
                       "MyInstallation.fsp" & t & "fsp" & t & "Dralalia_System.exe" & t & getHREF("Dralalia System.htm", "Dralalia System") & t & getIMG("FS.ico")
                      },
                "cellpadding='10'", {}, True)
        addPara({"§* §It is recommended that the computer does not hide the extensions of known file types.", _
                 "This can be set in the Windows Explorer menu Tools - Folder Options - View"})
        addIMG("Hide extensions.jpg")

        SaveHtmlFile("Other relevant Dralalia Software Applications")
    End Sub

    Sub Dralalia_Software_assistance()
        AddHeader("Dralalia Software assistance")
        SaveHtmlFile("Dralalia Software assistance")
    End Sub

    Sub Alarms()
        AddHeader("Alarms", "Alarms")
        doc.AppendLine(gTR("Shortcut") & " = Ctrl+Shift+A")
        SaveHtmlFile("Alarms")
    End Sub

    Sub Baskets_in_Line()
        AddHeader("Baskets in Line", "Baskets in Line")
        doc.AppendLine(gTR("Shortcut") & " = Ctrl+B")
        SaveHtmlFile("Baskets in Line")
    End Sub

    Sub Baskets_Analyzer()
        AddHeader("Baskets Analyzer", "Baskets Analyzer")
        ' gTR is applied only to "Shortcut", and translate False keeps the composed line from
        ' being looked up again as a whole.
        addPara(gTR("Shortcut") & " = Ctrl+D", , , False)
        ' The third argument True gives an ordered list of in-page links to the anchored headings
        ' below.
        addList({getHREF("#whatis", "What is the Baskets Analyzer?"), _
                getHREF("#selectingcriteria", "Selecting Parameters for Search"), _
                getHREF("#wildcards", "Using Wildcards"), _
                getHREF("#picker", "Date and Time Picker"), _
                getHREF("#visits", "Visit Details - Show Alarms"), _
                getHREF("#save", "Saving of Basket Report")
                }, , True)

        addPara("What is the Baskets Analyzer?", "Heading", "whatis")
        addPara({"The Baskets Analyzer queries the database where all baskets are saved.", _
        "The SQL query is formatted with predefined parameters available to the user by clicking.", _
        "With the Baskets Analyzer you can quickly find a particular basket or group of baskets."})
        addIMG("Baskets Analyzer.jpg")

        addPara("Selecting Parameters for Search", "Heading", "selectingcriteria")
        ' A bulleted list in which the introductory sentence is rendered as a list item like the
        ' search parameters after it.
        addList({"Create your search by combining any of the search parameters:", _
        "Baskets that entered the machine in a specific time span.", _
        "Baskets with a particular Barcode pattern.", _
        "Use *, ? and # to represent wildcards", _
        "Only Baskets with Remarks", _
        "Exclude or include specific basket codes.", _
        "Exclude or include specific alarm types.", _
        "Exclude or include specific operators."}, , False)

        addPara("Using Wildcards", "Heading", "wildcards")
        ' Columns 2 and 4, usage and result, are translated, while the Character and Example
        ' columns stay literal because they show wildcard syntax. The header row is translated
        ' whole because firstLineHeader is True.
        addTable({"Character" & t & "Usage" & t & "Example" & t & "Finds", _
        "*" & t & "Matches any number of characters." & t & "wh*" & t & "finds what, white and why", _
        "?" & t & "Matches any single alphanumeric character." & t & "b?ll" & t & "finds ball, bell and bill", _
        "[ ]" & t & "Matches any single character within the brackets." & t & "b[ae]ll" & t & "finds ball and bell but not bill", _
        "[! ]" & t & "Matches any character not in the brackets." & t & "b[!ae]ll" & t & "finds bill and bull but not bell", _
        "-" & t & "Matches any one of a range of characters." & t & "b[a-c]d" & t & "finds bad, bbd and bcd", _
        "#" & t & "Matches any single numeric character." & t & "1#3" & t & "finds 103, 113, 143"
        },
                "cellpadding='4' cellspacing='4' width='100%' cols = '20%, 40%, 40%'",
                {2, 4, 5}, True)


        addPara("Date and Time Picker", "Heading", "picker")
        ' Raw markup opens a table and its second cell, addPara writes into that cell, and the
        ' closing markup follows. The three steps must stay in this order for the image and
        ' paragraph to sit side by side.
        doc.AppendLine("<table cellpadding='10'><tr><td><img src='DateTimePicker.jpg' alt='' /></td><td>")
        addPara({"Click on the date.", _
        "Then change the time."})
        doc.AppendLine("</td></tr></table>")


        addPara("Visit Details - Show Alarms", "Heading", "visits")
        addPara("Right-click on a basket in the left panel and choose from the popup menu.")
        addIMG("Visit Details.jpg")

        addPara("Saving of a Basket Report", "Heading", "save")

        SaveHtmlFile("Baskets Analyzer")
    End Sub

    Sub Baskets()
        AddHeader("Baskets")
        doc.AppendLine(gTR("Shortcut") & " = Ctrl+B")
        SaveHtmlFile("Baskets")
    End Sub

    Sub Printouts()
        AddHeader("Printouts", "Printouts")
        doc.AppendLine(gTR("Shortcut") & " = Ctrl+P")
        SaveHtmlFile("Printouts")
    End Sub
    Sub Intervention()
        AddHeader("Intervention")
        SaveHtmlFile("Intervention")
    End Sub

    Sub Maintenance()
        AddHeader("Maintenance")
        addList({getHREF("#whatis", "What is a Maintenance?"), _
        getHREF("#howtoadd", "How to add a Maintenance"), _
        getHREF("#howtoremove", "How to remove a Maintenance"), _
        getHREF("#howtoview", "How to view / edit a Maintenance"), _
        getHREF("#details", "Details"), _
        getHREF("#prewarn", "Prewarn"), _
        getHREF("#due", "Maintenance due")
        }, , True)
        ' "See also" is translated separately and joined to a link with a non-breaking space.
        ' translate False stops the composed HTML from being sent to gTR.
        addPara(gTR("See also") & "&nbsp;" & getHREF("Maintenances.htm", gTR("Maintenance report")), , , False)
        addPara("What is a Maintenance?", "Heading", "whatis")
        addPara("You can define maintenances for any element in the tree of the Dralalia Machine")
        addPara("The Dralalia Maintenances allows you to define the frequency of maintenance of any element (Position, Accessory, Robot, etc) by using up to 5 criteria:")
        addList({"Number of baskets handled by the element", _
        "Number of hours in operation", _
        "Calendar interval", _
        "Calendar date", _
        "Periodicity"}, , True)
        ' Phrase lines have no paragraph around them, so the Warning span, "See" and the link read
        ' as one run of text in the browser.
        addPhrase("When supervisor password is enforced, the password will be required for adding, modification and removal of a Maintenance.", "Warning", True)
        addPhrase("See", , True)
        addPhrase(getHREF("Supervisor Password.htm", "Supervisor Password"), , False)

        addPara("How to add a Maintenance", "Heading", "howtoadd")

        ' In "select§ '§Add Maintenance§'." the pieces " '" and "'." are excepted, so the menu
        ' item name is translated on its own, between untranslated quotes.
        addPara({"Right-click on the element for wich you want to add a maintenance.", _
        "From the popup menu, select§ '§Add Maintenance§'."})
        addIMG("_addMaintenance.jpg")
        addPara("The new Maintenance is now opened for editing:")
        addIMG("_editMaintenance.jpg")

        addPara("Select one, two or three criteria by marking the checkbox.")
        addPara({"Maintenances are checked at regular intervals.", _
                 "The criteria are checked in the order they are presented and the first to trigger Due or Prewarn is used."})


        addPara("How to remove a Maintenance", "Heading", "howtoremove")

        addPara({"Right-click on the maintenance you want to remove.", _
        "From the popup menu, select§ '§Remove Maintenance§'."})
        addIMG("_removeMaintenance.jpg")

        addPara("How to view / edit a Maintenance", "Heading", "howtoview")

        addPara({"Right-click on the maintenance you want to view / modify.", _
        "From the popup menu, select§ '§View Maintenance§'."})
        addIMG("_viewMaintenance.jpg")

        addPara("Details", "Heading", "details")
        ' Two phrases: the plain note and the Warning span, each translated on its own and shown
        ' on one line.
        addPhrase("In the following image all criteria have been selected", , True)
        addPhrase("(not recommended)", "Warning", True)
        addIMG("_editMaintenance2.jpg")
        addPara("Name", "Subheading")
        addPara({"You can change the name of the maintenance in this text box.", "Be sure to give the maintenance a unique name."})
        addPara("Alarm generation", "Subheading")
        addPara("The checkbox in the lower left corner defines whether the maintenance, when due, will generate an alarm or not.")
        addPara("Maintenance Done", "Subheading")
        addPara({"The button 'Maintenance Done' is available at all times.", _
        "Clicking the button will reset the accumulated count of number of baskets handled and hours of operation for the maintenace.", _
        "The internal 'Reset Date' is set to the system clock time for the maintenance.", _
        "This event will also generate an Intervention on the parent element of the maintenance."})
        addPara("Message", "Subheading")
        addPara("A brief message for the operator.")
        addPara("Instructions", "Subheading")
        addPara("More detailed instructions or a reference to a written routine.")
        addPara("Affects Baskets in Positions", "Subheading")
        addPara({"The list shows all the positions in the machine.", _
        "If name is in red, the position is not marked to register visits.", _
        "Put a checkmark on the position where baskets will be affected if the maintenance is due (and generates alarm)."})

        addPara("Prewarn", "Heading", "prewarn")
        addPara("When the maintenance has reached a prewarn state, the following message will appear:")
        addIMG("_prewarnMaintenance.jpg")

        addPara("Maintenance due", "Heading", "due")
        addPara("When the maintenance has reached a due state, the following message will appear:")
        addIMG("_dueMaintenance.jpg")

        SaveHtmlFile("Maintenance")
    End Sub

    Sub Maintenances()
        AddHeader("Maintenances")
        doc.AppendLine(gTR("Shortcut") & " = Ctrl+M")
        addIMG("Maintenances.jpg")
        SaveHtmlFile("Maintenances")
    End Sub

    Sub Interventions()
        AddHeader("Interventions")
        SaveHtmlFile("Interventions")
    End Sub

    Sub Node_Properties()
        AddHeader("Node Properties")
        doc.AppendLine(gTR("Shortcut") & " = Ctrl+N")
        SaveHtmlFile("Node Properties")
    End Sub

    Sub Tools()
        AddHeader("Tools")
        addMenus(frmLogger.mnuTools, "mnuTools.jpg")
        SaveHtmlFile("Tools")
    End Sub

    Sub Start_New_Database()
        AddHeader("Start New Database")
        SaveHtmlFile("Start New Database")
    End Sub

    Sub Check_Maintenances()
        AddHeader("Check Maintenances")
        SaveHtmlFile("Check Maintenances")
    End Sub

    Sub Settings()
        AddHeader("Settings", "Settings")
        doc.AppendLine(gTR("Shortcut") & " = Ctrl+S")

        ' One help page per settings group is linked from here. The list comes from basSettings.
        Dim groups As List(Of String) = basSettings.GetGroups
        ' This local t hides the class field. It has one slot per group, and becomes a zero-length
        ' array when there are no groups, giving an empty list.
        Dim t(groups.Count - 1) As String
        Dim i As Integer = 0
        Dim s As String

        For i = 0 To groups.Count - 1
            ' Spaces become underscores, so group "Main Form" gives "Setting_Main_Form". That is
            ' both the file name and, through SaveHtmlFile, the page method called when the file
            ' is missing.
            s = "Setting_" & Replace(groups(i), " ", "_")
            t(i) = getHREF(s & ".htm", s)
        Next
        ' translate False because the items are already links with translated text; True makes the
        ' list ordered.
        addList(t, False, True)
        addIMG("Settings.jpg")
        SaveHtmlFile("Settings")
    End Sub
    Sub Cell_Contents_and_Descriptions()
        AddHeader("Cell Contents and Descriptions")
        SaveHtmlFile("Cell Contents and Descriptions")
    End Sub
    Sub Synchronize_System_Clock()
        AddHeader("Synchronize System Clock")
        SaveHtmlFile("Synchronize System Clock")
    End Sub

    Sub SMS()
        AddHeader("SMS", "SMS")
        addIMG("SMS.jpg")
        SaveHtmlFile("SMS")
    End Sub

    Sub Help()
        AddHeader("Help")
        addMenus(frmLogger.mnuHelp, "mnuHelp.jpg")
        SaveHtmlFile("Help")
    End Sub

    Sub Help_Contents()
        AddHeader("Help Contents")
        doc.AppendLine(gTR("Shortcut") & " = F1")
        addPara({"Opens the window that you are seeing now!"})
        SaveHtmlFile("Help Contents")
    End Sub

    Sub Recreate_Help()
        AddHeader("Recreate Help")
        addPara({"This action deletes all subfolders in the Help folder.", _
        "Then, for each language, all the images for the help are recreated.", _
        "Each document is recreated on demand, when the user clicks it in any link or in the contents tree of the help window."})
        SaveHtmlFile("Recreate Help")
    End Sub

    Sub About()
        AddHeader("About")
        addPara("The following image shows the About window when no licence is present.")
        addIMG("About No Licence.jpg")

        addPara("The following image shows the About window when licence is present.")
        addIMG("About.jpg")

        SaveHtmlFile("About")
    End Sub

    Sub Tool_bar()
        AddHeader("Tool bar")
        addIMG("Tool Bar.jpg")
        ' The phrase, the link and the next image follow each other as bare lines, reading as one
        ' sentence above the second screenshot.
        addPhrase("To remove the vertical text, use")
        addHREF("Show Text.htm", "Show Text")
        addIMG("Tool Bar No Text.jpg")

        Dim lst As New List(Of String)
        Dim folder As String = gAppPath & "\Help\"
        ' Only visible ToolStripButton items of the main tool strip are listed. Other item kinds
        ' fail the type-name test and are skipped.
        For Each item As Object In frmLogger.ToolStripMain.Items
            If item.GetType.Name = "ToolStripButton" Then
                Dim tsb As ToolStripButton = CType(item, ToolStripButton)
                If tsb.Visible Then
                    ' Each listed button needs a Tag, which names both the PNG written below and
                    ' the page linked from its row.
                    Dim tag As String = tsb.Tag.ToString
                    ' The images go to the Help folder itself, not the language folder. That is
                    ' where AddHeader looks for a title icon, which it refers to as "../name.png".
                    Dim img As String = folder & tag & ".png"
                    tsb.Image.Save(img, Imaging.ImageFormat.Png)
                    ' The image source here is the full file path rather than a relative one. The
                    ' link queues the button's page if that page is not yet built.
                    lst.Add(getIMG(img) & t & getHREF(tag & ".htm", tag, "<br/>"))
                End If
            End If
        Next
        ' A table with one icon and one link per row; addTable translates nothing here.
        addTable(lst, "cellspacing='10'", {}, False)

        SaveHtmlFile("Tool bar")
    End Sub

    Sub Logger()
        AddHeader("Logger")
        addMenus(frmLogger.mnuLogger, "mnuLogger.jpg")
        SaveHtmlFile("Logger")
    End Sub

    Sub Logger2008()
        AddHeader("Dralalia Logger")
        Dim s1, s2 As String
        ' The left cell is an ordered list of in-page links. The list's translation step leaves
        ' them untouched because each item starts with "<a href".
        s1 = getList({getHREF("#whatis", "What is Dralalia Logger?"), _
        getHREF("#whatcanbedone", "What can be done with the Dralalia Logger?"), _
        getHREF("#howdone", "How is it done?"), _
        getHREF("#hardware", "Hardware and Software requirements"), _
        getHREF("#device", "Dralalia Bus Device"), _
        getHREF("#licence", "Logger Licence")
        }, , True)
        ' The right cell holds the child links of the Logger2008 node in one untranslated
        ' paragraph. getPara needs a non-Nothing array, so that node is expected to have children.
        s2 = getPara(getChildLinks("Logger2008"), "", "", False)

        ' A single row whose tab splits it into the two cells built above.
        addTable({s1 & t & s2}, "cellpadding='10'", {}, False)

        addPara("What is Dralalia Logger?", "Heading", "whatis")
        addPara({"In order to comply with ISO-standards, manufacturing processes need to be logged.", _
        "The Dralalia Logger logs the production in a Dralalia Cleaning Machine."})

        addPara({"Dralalia Logger is a tool for automatic production logging in a Dralalia Cleaning Installation.", _
        "The parts to be cleaned are typically placed in baskets.", _
        "The baskets are moved to the different treatment positions (cleaning tanks, rinsing tanks, drying positions, etc) by one or several Dralalia robots."})

        addPara({"Dralalia Logger can assist you with the administration of process and hardware maintenance,", _
        "as well as keeping track of all interventions on the Dralalia cleaning machine.", _
        "The Dralalia Logger also keeps track of Alerts for each working session."})

        addPara("What can be done with the Dralalia Logger?", "Heading", "whatcanbedone")
        addList({"Save history of baskets passed through the Dralalia cleaning machine.", _
        "Key data for each basket, such as temperatures and residence time in each position are saved in the database.", _
        "Anomalies indication and reports", _
        "Document interventions, Total Preventive Maintenance", _
        "Permits statistical analysis of data stored in the database", _
        "Tool to organize process maintenance", _
        "Tool to organize hardware maintenance"}, , False)


        addPara("How is it done?", "Heading", "howdone")
        ' An empty paragraph used only as vertical spacing before the text.
        doc.AppendLine("<p></p> ")
        addPara({"The Dralalia Logger software is installed on a dedicated PC and has to be running in tandem with the cleaning machine.", _
        "The PC communicates with the cleaning machine control panel via the USB (Universal Serial Bus).", _
        "The user defines his maintenances including maintenance intervals", _
        "(number of baskets processed, number of days in operation, calendar interval or absolute calendar date as well as prewarn level),", _
        "description and purpose of the maintenance as well as an instruction for the operator.", _
        "Any intervention on the machine (process or hardware maintenance, repair) can be documented and registered in the database.", _
        getHREF("Databases.htm", "How Data are Created and Saved")}, , , True)


        addPara("Hardware and Software requirements", "Heading", "hardware")
        addPara("Your cleaning installation has to be prepared for Dralalia Logger and you need the following:")
        addList({"Dedicated Modern PC with Windows XP SP3 or later, 17-inch screen.", _
        "Microsoft Office Professional 2000 or later (optional)", _
        "One USB Port (Universal Serial Bus) for communication with the Electrical Cabinet.", _
        "One printer for reports (optional)"}, , False)


        addPara("Dralalia Bus Device", "Heading", "device")
        addPara({"If you have not yet installed the drivers for the Dralalia Bus Device,", _
        "follow the instructions in folder Doc in the installation folder."})
        ' The driver file names are shown as plain text, not links. translate False keeps them
        ' verbatim along with the separator.
        addPara({"Dralalia USB device driver on Vista.htm", " / ", " Dralalia USB device driver on XP.htm"}, "Line", , False)
        addPara({"Connect the Dralalia USB Device to the machine and the PC.", _
        "The device has a small LED that should be green when connected to the PC.", _
        "Check that the device is recognized by the computer."})
        addIMG("USB Device.gif")

        addPara("Logger Licence", "Heading", "licence")
        addPara("Find the following file and send it to Dralalia to obtain your Dralalia Logger Licence:", "Warning", "licence")
        ' The path is wrapped in a span of class Line and left untranslated; the break after it
        ' starts a new line.
        addPhrase("\Dralalia 2009\Logger License Application.txt", "Line", False)
        addPhrase("<br/>", , False)
        addPhrase("Once obtained, use menu Logger /")
        ' The link is followed by ". " to end the sentence begun by the phrase before it.
        addHREF("Enable Licence.htm", "Enable Licence", ". ")

        SaveHtmlFile("Logger2008")
    End Sub

    Sub [Exit]()
        AddHeader("Exit")
        SaveHtmlFile("Exit")
    End Sub

    Sub Simulation()
        AddHeader("Simulation", "Simulation")
        ' Same menu listing as the other menu pages, taken from the simulation menu and its
        ' screenshot.
        addMenus(frmLogger.SimulationMenu, "SimulationMenu.jpg")
        SaveHtmlFile("Simulation")
    End Sub
    Sub Start_Simulation()
        AddHeader("Start Simulation")
        doc.AppendLine(gTR("Shortcut") & " = Ctrl+Ins")
        SaveHtmlFile("Start Simulation")
    End Sub

    Sub Dimensions()
        AddHeader("Dimensions")
        SaveHtmlFile("Dimensions")
    End Sub

    Sub Coordinates()
        AddHeader("Coordinates")
        SaveHtmlFile("Coordinates")
    End Sub

    Sub Menubar()
        AddHeader("Menubar")
        addIMG("Menu Bar.jpg")
        ' The loop variable casts every item of mnuStrip to ToolStripMenuItem, so the strip must
        ' hold only that item type. Only visible menus with drop-down items are linked, joined by
        ' a bar between non-breaking spaces, and each target is the menu's Tag plus ".htm".
        For Each m As ToolStripMenuItem In frmLogger.mnuStrip.Items
            If m.HasDropDownItems AndAlso m.Visible Then
                addHREF(m.Tag.ToString & ".htm", m.Text, "&nbsp;|&nbsp;", False)
            End If
        Next

        SaveHtmlFile("Menubar")
    End Sub

    Sub Setting_Alarms()
        AddHeader("Setting_Alarms")
        ' Each settings page passes its group name and screenshot to ProduceSettingsHelp between
        ' the header and the save. The group name selects which settings are listed.
        ProduceSettingsHelp("Alarms.jpg", "Alarms")
        SaveHtmlFile("Setting_Alarms")
    End Sub
    Sub Setting_Logger()
        AddHeader("Setting_Logger")
        ProduceSettingsHelp("Logger.jpg", "Logger")
        SaveHtmlFile("Setting_Logger")
    End Sub
    Sub Setting_Supervisor()
        AddHeader("Setting_Supervisor")
        ProduceSettingsHelp("Supervisor.jpg", "Supervisor")
        SaveHtmlFile("Setting_Supervisor")
    End Sub
    Sub Setting_Instruments()
        AddHeader("Setting_Instruments")
        ProduceSettingsHelp("Instruments.jpg", "Instruments")
        SaveHtmlFile("Setting_Instruments")
    End Sub
    Sub Setting_Barcode()
        AddHeader("Setting_Barcode")
        ProduceSettingsHelp("Barcode.jpg", "Barcode")
        SaveHtmlFile("Setting_Barcode")
    End Sub
    Sub Setting_Main_Form()
        AddHeader("Setting_Main_Form")
        ProduceSettingsHelp("Main Form.jpg", "Main Form")
        SaveHtmlFile("Setting_Main_Form")
    End Sub
    Sub Setting_Basket_Printouts()
        AddHeader("Setting_Basket_Printouts")
        ProduceSettingsHelp("Basket Printouts.jpg", "Basket Printouts")
        SaveHtmlFile("Setting_Basket_Printouts")
    End Sub
    Sub Setting_Colors()
        AddHeader("Setting_Colors")
        ProduceSettingsHelp("Colors.jpg", "Colors")
        SaveHtmlFile("Setting_Colors")
    End Sub

    Sub Popup_Menu()
        AddHeader("Popup Menu")
        SaveHtmlFile("Popup Menu")
    End Sub
    Sub Icons()
        AddHeader("Icons")
        addIMG("Icons.jpg")
        SaveHtmlFile("Icons")
    End Sub

    ''' <summary>
    ''' Starts a new page by replacing doc and PendingDocs, which drops any unsaved content, then
    ''' writes the XHTML head and a title table. The page title goes through gTR, while the head
    ''' title is the translated "Title" key on every page. styles.css and the logo resolve relative
    ''' to the language folder the page is saved in.
    ''' </summary>
    Private Sub AddHeader(ByVal Title As String, Optional ByVal icon As String = "")
        doc = New StringBuilder
        PendingDocs = New List(Of String)
        doc.AppendLine("<!DOCTYPE html PUBLIC '-//W3C//DTD XHTML 1.1//EN' 'http://www.w3.org/TR/xhtml11/DTD/xhtml11.dtd'>")
        doc.AppendLine("<html><head>")
        doc.AppendLine("<title>" & gTR("Title") & "</title>")
        doc.AppendLine("<link rel = 'stylesheet' type = 'text/css' href = 'styles.css' />")
        doc.AppendLine("<meta http-equiv='Content-Type' content='text/html; charset=utf-8'/>")
        doc.AppendLine("</head>")
        doc.AppendLine("<body>")
        doc.AppendLine("<table width ='100%' border='0'><tr><td><span class='Title'>" & gTR(Title) & "</span>")
        ' An icon is shown only when a PNG of that name exists in the Help folder. The "../"
        ' prefix reaches it from the language folder where the page is written.
        If icon.Length > 0 Then
            If fso.FileExists(gAppPath & "\Help\" & icon & ".png") Then
                doc.AppendLine("<img alt='' src='../" & icon & ".png'>")
            End If
        End If
        doc.AppendLine("</td>")
        doc.AppendLine("<td align ='right' ><img alt='Logo' src='fisalo6.gif' /></td>")
        doc.AppendLine("</tr></table>")

    End Sub

    ''' <summary>
    ''' Closes body and html. It is called only from SaveHtmlFile, so nothing should be appended to
    ''' a page after it is saved.
    ''' </summary>
    Private Sub EndTags()
        doc.AppendLine("</body></html>")
    End Sub

    ''' <summary>
    ''' Appends a Warning paragraph whose second item is a link to the supervisor settings page;
    ''' getSupervisorText returns the same markup instead of appending it.
    ''' </summary>
    Private Sub addSupervisorText()
        addPara({"This action requires supervisor password, if enforced in Settings", getHREF("Setting_Supervisor.htm", "Supervisor")}, "Warning")
    End Sub

    Private Function getSupervisorText() As String
        Return getPara({"This action requires supervisor password, if enforced in Settings", getHREF("Setting_Supervisor.htm", "Supervisor")}, "Warning")
    End Function

    ''' <summary>
    ''' Writes the body of a settings group page: a bulleted list of in-page links, the screenshot,
    ''' then one heading and description per setting. The headings are gathered in v during the link
    ''' loop and appended last, so they follow the image.
    ''' </summary>
    Private Sub ProduceSettingsHelp(ByVal img As String, ByVal group As String)
        ' Moves the settings recordset to its first record before the group is read.
        basData.rSettings.MoveFirst()
        Dim ss() As String = {}
        ' Returns the setting names and fills ss with their descriptions. The loop indexes ss with
        ' the same i, so both arrays must match in length and order.
        Dim tt() As String = basSettings.GetSettingsAndDescriptionsPerGroup(group, ss)
        Dim v As String = ""
        Dim s As String
        For i = 0 To tt.Count - 1
            s = tt(i)
            ' The link target is the lowercased name; for example, a setting "Abc Def" links to
            ' "#abc def", which matches the anchor given to its heading below.
            tt(i) = getHREF("#" & s.ToLower, s)
            ' A description beginning with "Requires Password" has that phrase replaced by the
            ' full supervisor warning paragraph, link included. Replace changes every occurrence,
            ' not only the leading one.
            If ss(i).StartsWith("Requires Password") Then
                ss(i) = Replace(ss(i), "Requires Password", getSupervisorText)
            End If
            ' The heading goes through GetTranslatedSplit inside getPara, while the description is
            ' appended as is, untranslated.
            v &= getPara({s}, "Heading", s.ToLower) & ss(i)
        Next
        ' The link texts were translated inside getHREF, so the list is not translated again;
        ' False makes it bulleted.
        addList(tt, False, False)
        addIMG(img)
        doc.AppendLine(v)
    End Sub

    ''' <summary>
    ''' Closes the body and writes the page to Help\&lt;language&gt;\&lt;name&gt;.htm, overwriting
    ''' any earlier copy. It then generates the pages queued while building it. The language folder
    ''' is not created here, so it must already exist.
    ''' </summary>
    Private Sub SaveHtmlFile(ByVal name As String)
        EndTags()
        Dim p As String
        p = gAppPath & "\Help\" & CurrentLanguage & "\" & name & ".htm"
        ' The file is written before queued pages are built. A nested page that links back here
        ' then finds this file and does not queue it, which keeps mutual links from recursing
        ' endlessly.
        IO.File.WriteAllText(p, doc.ToString, System.Text.Encoding.UTF8)
        ' For Each keeps the list object it started with. Each nested page's AddHeader assigns a
        ' fresh list to PendingDocs instead of clearing this one, so this enumeration is
        ' undisturbed and the whole queue of this page is processed.
        For Each s In PendingDocs
            Try
                ' A late-bound call on HelpDocuments using the queued name with spaces as
                ' underscores, so "Barcode Associations" calls Barcode_Associations. Any
                ' exception, including a name with no such method, is discarded and the next name
                ' is tried.
                CallByName(HelpDocuments, Replace(s, " ", "_"), CallType.Method)
            Catch ex As Exception
            End Try

        Next
    End Sub

    ''' <summary>
    ''' Copies the array into a new list in order. A Nothing array makes the For Each throw, so
    ''' callers must pass a real array.
    ''' </summary>
    Private Function ArrayToList(ByVal items() As String) As List(Of String)
        Dim LL As New List(Of String)
        For Each s As String In items
            LL.Add(s)
        Next
        Return LL
    End Function

    ''' <summary>
    ''' Copies the list in order. An empty list gives a zero-length array because the upper bound is
    ''' -1.
    ''' </summary>
    Private Function ListToArray(ByVal LL As List(Of String)) As String()
        Dim t(LL.Count - 1) As String
        Dim i As Integer
        For Each s As String In LL
            t(i) = s
            i += 1
        Next
        Return t
    End Function

    ''' <summary>
    ''' Builds one paragraph from several items, each preceded by a space, so {"A","B"} with anchor
    ''' "x" gives "&lt;p&gt;&lt;a name='x'&gt; A B&lt;/a&gt;&lt;/p&gt;". With translate set, each
    ''' item goes through GetTranslatedSplit, so § pieces and embedded links are handled piece by
    ''' piece.
    ''' </summary>
    Private Function getPara(ByVal items() As String, _
                             Optional ByVal [class] As String = "", _
                             Optional ByVal anchorName As String = "", _
                             Optional ByVal translate As Boolean = True) As String

        Dim cl As String = ""
        Dim a As String = ""
        Dim e As String = ""
        If anchorName.Length > 0 Then
            a = "<a name='" & anchorName & "'>"
            e = "</a>"
        End If
        If [class].Length > 0 Then
            cl = " class='" & [class] & "'"
        End If

        Dim p As String = "<p" & cl & ">" & a
        Dim s As String
        ' A Nothing array throws here. The array overload of addPara checks for Nothing first, but
        ' direct callers of getPara do not.
        For Each s In items
            If translate Then s = GetTranslatedSplit(s)
            p &= " " & s
        Next
        Return p & e & "</p>"
    End Function

    Private Sub addPara(ByVal items() As String, _
                        Optional ByVal [class] As String = "", _
                        Optional ByVal anchorName As String = "", _
                        Optional ByVal translate As Boolean = True)
        ' Nothing is skipped silently, which is how an empty result from getChildLinks writes no
        ' paragraph.
        If items IsNot Nothing Then
            addPara(ArrayToList(items), [class], anchorName, translate)
        End If
    End Sub

    Private Sub addPara(ByVal items As List(Of String), _
                        Optional ByVal [class] As String = "", _
                        Optional ByVal anchorName As String = "", _
                        Optional ByVal translate As Boolean = True)
        ' The list is turned back into an array so the paragraph comes from the same getPara that
        ' callers use to nest paragraphs inside table cells.
        doc.AppendLine(getPara(ListToArray(items), [class], anchorName, translate))
    End Sub

    ''' <summary>
    ''' Decides whether a piece is kept as is rather than passed to gTR. Numbers are kept. A single
    ''' character is kept unless it is a letter from a to z or A to Z. A string that trims to one
    ''' character, such as " - " or " (", is kept. Otherwise the piece must equal one whole entry of
    ''' the list below.
    ''' </summary>
    Private Function ExceptFromTranslation(ByVal b As String) As Boolean
        ExceptFromTranslation = False
        If IsNumeric(b) Then
            ExceptFromTranslation = True
        ElseIf b.Length = 1 Then
            ExceptFromTranslation = Not (b Like "[a-z]" Or b Like "[A-Z]")
        ElseIf b.Trim.Length = 1 Then
            ExceptFromTranslation = True
        Else
            ' Wrapping b in "_" forces a whole-entry match, so ":&nbsp;" matches but ":&nb" does
            ' not. The entries are " (", ")", " - ", ":&nbsp;", "&nbsp;", "<br />", "<br/>", "' "
            ' and "'.".
            ExceptFromTranslation = InStr("_ (_)_ - _:&nbsp;_&nbsp;_<br />_<br/>_' _'._", "_" & b & "_") > 0
        End If
    End Function

    ''' <summary>
    ''' Splits on §, translates each piece separately and rejoins without the marks, so "Examples§:"
    ''' becomes gTR("Examples") followed by ":". Pieces starting with "&lt;a href" are kept, so a
    ''' link already translated by getHREF is not looked up again. Text with no § is a single piece,
    ''' translated whole.
    ''' </summary>
    Private Function GetTranslatedSplit(ByVal s As String) As String
        Dim ss As String = ""
        For Each b As String In Split(s, "§")
            If ExceptFromTranslation(b) Then
                ss &= b
            ElseIf b.StartsWith("<a href") Then
                ss &= b
            Else
                ss &= gTR(b)
            End If
        Next
        Return ss
    End Function

    ''' <summary>
    ''' Translates the whole string with gTR, with no § splitting and no link pass-through, so
    ''' strings holding markup or links are passed with translate False. Anchor and class are
    ''' handled as in getPara, but without the leading space.
    ''' </summary>
    Private Sub addPara(ByVal s As String, _
                        Optional ByVal [class] As String = "", _
                        Optional ByVal anchorName As String = "", _
                        Optional ByVal translate As Boolean = True)
        Dim cl As String = ""
        Dim a As String = ""
        Dim e As String = ""
        If translate Then s = gTR(s)
        If anchorName.Length > 0 Then
            a = "<a name='" & anchorName & "'>"
            e = "</a>"
        End If
        If [class].Length > 0 Then
            cl = " class='" & [class] & "'"
        End If
        doc.AppendLine("<p" & cl & ">" & a & s & e & "</p>")
    End Sub

    ''' <summary>
    ''' Appends a bare line, wrapped in a span when a class is given, with no paragraph around it.
    ''' The whole string is translated unless it is an excepted piece, and consecutive phrases read
    ''' as one run of text in the browser.
    ''' </summary>
    Private Sub addPhrase(ByVal s As String, _
                         Optional ByVal [class] As String = "", _
                         Optional ByVal translate As Boolean = True)
        Dim c1 As String = ""
        Dim c2 As String = ""
        If [class].Length > 0 Then
            c1 = "<span class='" & [class] & "'>"
            c2 = "</span>"
        End If
        If translate Then
            If Not ExceptFromTranslation(s) Then
                s = gTR(s)
            End If
        End If
        doc.AppendLine(c1 & s & c2)
    End Sub


    Private Sub addList(ByVal items() As String, _
                        Optional ByVal translate As Boolean = True, _
                        Optional ByVal ordered As Boolean = True)
        ' Items must not be Nothing, because ArrayToList enumerates them.
        addList(ArrayToList(items), translate, ordered)
    End Sub

    Private Sub addList(ByVal items As List(Of String), _
                        Optional ByVal translate As Boolean = True, _
                        Optional ByVal ordered As Boolean = True)
        doc.AppendLine(getList(items, translate, ordered))
    End Sub

    Private Function getList(ByVal items() As String, _
                        Optional ByVal translate As Boolean = True, _
                        Optional ByVal ordered As Boolean = True) As String
        Return getList(ArrayToList(items), translate, ordered)
    End Function

    ''' <summary>
    ''' With translate set, each item goes through GetTranslatedSplit. ordered True gives a numbered
    ''' list and False a bulleted one. The defaults are translated and ordered, so a call passing
    ''' only False as the third argument gives translated bullets.
    ''' </summary>
    Private Function getList(ByVal items As List(Of String), _
                        Optional ByVal translate As Boolean = True, _
                        Optional ByVal ordered As Boolean = True) As String
        Dim t As String = "ul"
        If ordered Then t = "ol"
        Dim s As New StringBuilder
        s.AppendLine("<" & t & ">")
        For Each l As String In items
            If translate Then l = GetTranslatedSplit(l)
            s.AppendLine("<li>" & l & "</li>")
        Next
        s.AppendLine("</" & t & ">")
        Return s.ToString
    End Function


    ''' <summary>
    ''' The image is always placed in its own paragraph, because the last argument passed to getIMG
    ''' is fixed at True.
    ''' </summary>
    Private Sub addIMG(ByVal ref As String, _
                       Optional ByVal alt As String = "", _
                       Optional ByVal translate As Boolean = True, _
                       Optional ByVal para As Boolean = True)
        doc.AppendLine(getIMG(ref, alt, translate, True))
    End Sub

    ''' <summary>
    ''' The alt text is translated when translate is set. With para False the tag is returned bare
    ''' for use inside table cells, as the icon cells do.
    ''' </summary>
    Private Function getIMG(ByVal ref As String, _
                       Optional ByVal alt As String = "", _
                       Optional ByVal translate As Boolean = True, _
                       Optional ByVal para As Boolean = True) As String

        If translate Then alt = gTR(alt)
        Dim s As String
        s = "<img src='" & ref & "' alt='" & alt & "' />"
        If para Then s = "<p>" & s & "</p>"
        Return s
    End Function

    ''' <summary>
    ''' Returns an anchor tag with the text, translated when translate is set, followed by del. As a
    ''' side effect, a ref not starting with "#" whose file is absent from the current language
    ''' folder has its base name queued in PendingDocs, so SaveHtmlFile builds that page after this
    ''' one.
    ''' </summary>
    Private Function getHREF(ByVal ref As String, _
                             ByVal text As String, _
                             Optional ByVal del As String = "", _
                             Optional ByVal translate As Boolean = True) As String
        Dim t As String = text
        If translate Then t = gTR(t)
        Dim b As String
        If Not ref.StartsWith("#") Then
            If Not fso.FileExists(gAppPath & "\Help\" & CurrentLanguage & "\" & ref) Then
                ' The base name drops folder and extension, so "Barcode Associations.htm" gives
                ' "Barcode Associations".
                b = fso.GetBaseName(ref)
                ' "Exit" is a reserved word, so its page method is declared [Exit]; the queued
                ' name stays plain, since late binding finds the method by its plain name.
                PendingDocs.Add(b)
            End If
        End If
        Return "<a href='" & ref & "'>" & t & "</a>" & del
    End Function
    Private Sub addHREF(ByVal ref As String, _
                             ByVal text As String, _
                             Optional ByVal del As String = "", _
                             Optional ByVal translate As Boolean = True)

        ' The link is appended as its own bare line, not inside a paragraph, so neighbouring
        ' phrases and links flow together.
        doc.AppendLine(getHREF(ref, text, del, translate))
    End Sub

    Private Sub addTable(ByVal rr() As String, _
                         ByVal format As String, _
                         ByVal translatecolumns() As Integer, _
                         Optional ByVal firstLineHeader As Boolean = False)
        addTable(ArrayToList(rr), format, translatecolumns, firstLineHeader)
    End Sub

    ''' <summary>
    ''' Each row string becomes one table row, split on tabs into cells numbered from 1. With
    ''' firstLineHeader, every cell of row 1 becomes a translated header cell whatever
    ''' translatecolumns holds. Other cells are translated only if their number is listed; for
    ''' example, "A" &amp; t &amp; "B" with {2} gives A untouched and B translated.
    ''' </summary>
    Private Sub addTable(ByVal rr As List(Of String), _
                         ByVal format As String, _
                         ByVal translatecolumns() As Integer, _
                         Optional ByVal firstLineHeader As Boolean = False)

        ' format is inserted raw into the table tag, so it can carry any attributes, including
        ' custom ones such as cols.
        Dim s As String = "<table " & format & ">"
        Dim r As Integer = 0
        For Each a As String In rr
            r += 1
            s &= vbCrLf & "<tr>"
            Dim c As Integer = 0
            ' A row with no tab becomes one cell, and rows need not have equal cell counts.
            For Each v As String In Split(a, vbTab)
                c += 1
                If r = 1 And firstLineHeader Then
                    s &= "<th>" & GetTranslatedSplit(v) & "</th>"
                    Continue For
                End If
                If translatecolumns.Contains(c) Then
                    v = GetTranslatedSplit(v)
                End If
                s &= "<td>" & v & "</td>"

            Next
            s &= "</tr>"
        Next
        doc.AppendLine(s & "</table>")
    End Sub

    ''' <summary>
    ''' Builds a one-row table with the menu screenshot in one cell and, in the other, a paragraph
    ''' with one link per menu item to the page named by the item's Tag. Only ToolStripMenuItem
    ''' entries are used, so separators and other item kinds are skipped, and each used item needs a
    ''' Tag.
    ''' </summary>
    Private Sub addMenus(ByVal m As ToolStripMenuItem, ByVal imageName As String)
        Dim lst As New List(Of String)
        For Each item As Object In m.DropDownItems
            If item.GetType.Name = "ToolStripMenuItem" Then
                Dim tsmi As ToolStripMenuItem = CType(item, ToolStripMenuItem)
                ' For mnuFile the loop ends at the first item whose text starts with "1", so that
                ' item and all items after it are left out.
                If m.Name = "mnuFile" AndAlso tsmi.Text.StartsWith("1") Then
                    Exit For
                End If
                ' The link text is the item's own Text and is not translated again. "<br/>" puts
                ' one link per line.
                lst.Add(getHREF(tsmi.Tag.ToString & ".htm", tsmi.Text, "<br/>", False))
            End If
        Next
        ' getPara with translate False joins the links with spaces, and the tab splits the image
        ' and the links into the two cells.
        Dim s As String = getIMG(imageName) & vbTab & getPara(ListToArray(lst), translate:=False)

        addTable({s}, "cellpadding='10'", {}, False)
    End Sub

    ''' <summary>
    ''' Looks up the page's node in the help window's tree and returns one link per child, in tree
    ''' order. It returns Nothing when the node is missing or has no children.
    ''' </summary>
    Private Function getChildLinks(ByVal page As String) As String()
        Dim nn As TreeNode = frmHelp.getNode(page)
        Dim ss() As String = Nothing
        Dim i As Integer = 0
        If nn IsNot Nothing Then
            If nn.Nodes.Count > 0 Then
                ReDim ss(nn.Nodes.Count - 1)
                For Each t As TreeNode In nn.Nodes
                    Dim s As String = t.Tag.ToString
                    ' Each child Tag is a file name whose last four characters are dropped for the
                    ' link text, so "Main Window.htm" gives "Main Window", which getHREF then
                    ' translates. Tags must therefore be at least four characters long.
                    Dim name As String = Left(s, s.Length - 4)
                    ' The link also queues the child's page when its file is missing, so building
                    ' a parent page builds its unbuilt children too.
                    ss(i) = getHREF(s, name, "<br/>", True)
                    i += 1
                Next
            End If
        End If
        Return ss
    End Function
End Class
