' Builds a catalogue of scripting commands grouped by object name and hands back one group on
' request. The single method fills the shared dictionary ElencoComandiLUA the first time it finds
' it empty, and walks through the groups in a fixed order: it sets Cat to a group name, adds an
' empty list under that key, then appends the group's entries through the indexer. After the
' build, and on every later call, it lowercases the requested name and returns the matching list
' or a new empty one. The dictionary is a field of the partial class, so its contents outlive each
' call and are shared by every caller. Many templates name, between asterisks, the group that
' holds the commands of the object they return, and that ties the groups together.
Imports TXTextControl
Imports DevExpress.XtraRichEdit
Imports System.Security.Permissions
Imports DevExpress.XtraPrinting.Export.Pdf
Imports System.Linq
Imports System.Security.Policy
Imports System.IO
Imports System.Collections.Generic
Imports Zenrerex.CPocketSell.TL
Imports System.Text.RegularExpressions
Imports Zenrerex.CPocketSell.PV

Partial Class CPocketSell


    ''' <summary>
    ''' Returns the scripting commands of one object group, and builds the whole catalogue on the
    ''' first call. The catalogue is ElencoComandiLUA, a dictionary that maps a lowercase group name
    ''' to its list of TipComandoLua. Each entry holds a template in Comando, a translated text in
    ''' Descrizione, and SoloWindows, which is 1 for desktop-only commands and 0 otherwise. An
    ''' unknown group gives an empty list, never Nothing.
    ''' </summary>
    Public Function ComandiLua(Oggetto As String) As List(Of TipComandoLua)
        ' The catalogue is filled only while the dictionary is empty, so every later call skips
        ' this block and reuses what was built. Descriptions are therefore translated through
        ' MMain.nt.TR once, at first use, and later calls return those same strings. An entry
        ' under any key is enough to skip the whole build.
        If ElencoComandiLUA.Count = 0 Then
            ' Cat is the one key variable the whole build reuses. Each group sets it, adds an
            ' empty list under it, then appends through ElencoComandiLUA(Cat). If any TR call or
            ' Add throws midway, the groups already added remain. The next call then finds Count
            ' above zero and answers from that partial catalogue without building again.
            Dim Cat As String = "dataview"
            ' The value in force for the first Add is datauser, so that group is created first.
            ' The dataview list is created later under its own assignment of Cat, and the Add
            ' there is the only one for that key.
            Cat = "datauser"
            ' Dictionary.Add throws ArgumentException when the key already exists, so each group
            ' name may be added only once. A repeated Cat value stops the build at that point.
            ' Keys must be lowercase, because the lookup at the end lowercases the requested name
            ' before searching.
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ' Text between asterisks is a placeholder for the user to replace, and the word before
            ' '=' names what the call gives back. getuserid and getstringuserid share the
            ' translation key LUA112, so both show the same description, and editing that text
            ' changes both.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*number* = datauser.getuserid()", .Descrizione = MMain.nt.TR("LUA112"), .SoloWindows = 0})
            ' The leading *string* versus *number* is the only text that tells the user which of
            ' these two forms returns the identifier as text.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*string* = datauser.getstringuserid()", .Descrizione = MMain.nt.TR("LUA112"), .SoloWindows = 0})
            ' The indexer ElencoComandiLUA(Cat) fetches the list stored a few lines above. It
            ' would throw KeyNotFoundException if that Add had not run first, so each group's Add
            ' must come before its entries.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = datauser.getusername()", .Descrizione = MMain.nt.TR("LUA111"), .SoloWindows = 0})
            ' Entries keep insertion order in the list, so ComandiLua("datauser")(3) is this
            ' getusercategory template. It follows getuserid, getstringuserid and getusername at
            ' indexes 0 to 2.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = datauser.getusercategory()", .Descrizione = MMain.nt.TR("LUA187"), .SoloWindows = 0})

            ' These three user properties use the same translation keys as program.usereasy,
            ' program.userinitials and program.userdisplayname further down. The two groups
            ' therefore always show identical descriptions for them.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = datauser.usereasy()", .Descrizione = MMain.nt.TR("LUA271"), .SoloWindows = 0})
            ' Like usereasy above, this template ends with empty parentheses, which marks it as a
            ' call rather than a property read such as cartaction.qty.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = datauser.userinitials()", .Descrizione = MMain.nt.TR("LUA272"), .SoloWindows = 0})
            ' This is the seventh and last datauser entry, so ComandiLua("datauser").Count is 7
            ' once the build has run.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = datauser.userdisplayname()", .Descrizione = MMain.nt.TR("LUA273"), .SoloWindows = 0})


            ' cartaction entries are plain property reads with no arguments.
            Cat = "cartaction"
            ' A fresh List is created for each group, so no two keys share a list. Edits made
            ' through one group's returned list never show up in another group.
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ' Key order does not follow list order here: index uses LUA257, qty LUA259 and step
            ' LUA258, and entry 1 is qty. Reordering these lines changes the indexes callers see,
            ' not which description goes with which command.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = cartaction.index", .Descrizione = MMain.nt.TR("LUA257"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = cartaction.qty", .Descrizione = MMain.nt.TR("LUA259"), .SoloWindows = 0})
            ' With this line the group holds three entries: index at 0, qty at 1 and step at 2.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = cartaction.step", .Descrizione = MMain.nt.TR("LUA258"), .SoloWindows = 0})

            ' Notification objects come from dataview.newnotification() or
            ' program.newnotification(), both listed below with translation key LUA244. The
            ' *notification* placeholder stands for the variable that holds one.
            Cat = "notification"
            ' The key is written without asterisks, while the templates in this group use
            ' *notification*. ComandiLua("*notification*") lowercases to a string that still has
            ' its asterisks, finds no key, and returns an empty list.
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ' The action calls come first in this list and the property reads start at read
            ' further down. A caller that shows the list in order therefore shows the actions at
            ' the top.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*notification*.actionallert()", .Descrizione = MMain.nt.TR("LUA227"), .SoloWindows = 0})
            ' Arguments are separated by commas with no spaces inside the parentheses, the same
            ' layout the other multi-argument templates use.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*notification*.actionemail(*email*)", .Descrizione = MMain.nt.TR("LUA264"), .SoloWindows = 0})
            ' The three template-mail entries sit together and use the consecutive keys LUA276,
            ' LUA277 and LUA278.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*notification*.idtemplatemail(*value*)", .Descrizione = MMain.nt.TR("LUA276"), .SoloWindows = 0})
            ' addvaluetemplatemail takes a *key* and *value* pair, the same two placeholders that
            ' httprequest.addheader takes.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*notification*.addvaluetemplatemail(*key*,*value*)", .Descrizione = MMain.nt.TR("LUA277"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*notification*.clearvaluetemplatemail()", .Descrizione = MMain.nt.TR("LUA278"), .SoloWindows = 0})
            ' actionopendataview takes *tablename* then *gguid*, the same order as
            ' program.newdataview, dataview.switchdataview and program.showdataview.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*notification*.actionopendataview(*tablename*,*gguid*)", .Descrizione = MMain.nt.TR("LUA228"), .SoloWindows = 0})


            ' From here on, the notification entries carry a *value* = prefix, so the templates
            ' suggest assigning the result. This holds even for calls such as delete() and save().
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *notification*.read", .Descrizione = MMain.nt.TR("LUA229"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *notification*.datecreation", .Descrizione = MMain.nt.TR("LUA230"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *notification*.dateuntil", .Descrizione = MMain.nt.TR("LUA231"), .SoloWindows = 0})
            ' datecreation, dateuntil, datenotification and datereminder use separate keys, LUA230
            ' to LUA233, so each date has its own description.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *notification*.datenotification", .Descrizione = MMain.nt.TR("LUA232"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *notification*.datereminder", .Descrizione = MMain.nt.TR("LUA233"), .SoloWindows = 0})
            ' listusers, removeuser and adduser use LUA234 to LUA236. The two user calls take
            ' *username*, the same placeholder that program.newdatauser takes.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *notification*.listusers()", .Descrizione = MMain.nt.TR("LUA234"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *notification*.removeuser(*username*)", .Descrizione = MMain.nt.TR("LUA235"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *notification*.adduser(*username*)", .Descrizione = MMain.nt.TR("LUA236"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *notification*.repetition", .Descrizione = MMain.nt.TR("LUA237"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *notification*.typebefore", .Descrizione = MMain.nt.TR("LUA238"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *notification*.description", .Descrizione = MMain.nt.TR("LUA239"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *notification*.title", .Descrizione = MMain.nt.TR("LUA240"), .SoloWindows = 0})
            ' delete() and save() sit among the property reads rather than with the action calls
            ' at the top. The list order is simply the order of these lines.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *notification*.delete()", .Descrizione = MMain.nt.TR("LUA241"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *notification*.save()", .Descrizione = MMain.nt.TR("LUA242"), .SoloWindows = 0})
            ' gguid here is a property read without parentheses, while dataview.gguid() is written
            ' as a call. Only the template text tells the user which form to type.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *notification*.gguid", .Descrizione = MMain.nt.TR("LUA243"), .SoloWindows = 0})

            ' hide is the only notification entry whose result placeholder is *bool* rather than
            ' *value*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*bool* = *notification*.hide", .Descrizione = MMain.nt.TR("LUA287"), .SoloWindows = 0})

            ' An httprequest comes from program.newhttprequest(), which carries SoloWindows = 1,
            ' while every entry in this group carries 0. The flag belongs to each entry and is not
            ' inherited from the command that creates the object.
            Cat = "httprequest"
            ' The key matches the *httprequest* result placeholder of program.newhttprequest.
            ' Taking the word between the asterisks of that result leads to this group.
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ' sendget and sendpost share the trailing *boolean_isparse* argument. sendpost adds a
            ' *table* between the URL and that flag.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *httprequest*.sendget(*url*,*boolean_isparse*)", .Descrizione = MMain.nt.TR("LUA185"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *httprequest*.sendpost(*url*,*table*,*boolean_isparse*)", .Descrizione = MMain.nt.TR("LUA186"), .SoloWindows = 0})
            ' addheader and clearheader carry *value* = prefixes, like the property reads below
            ' them.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *httprequest*.addheader(*key*,*value*)", .Descrizione = MMain.nt.TR("LUA247"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *httprequest*.clearheader()", .Descrizione = MMain.nt.TR("LUA248"), .SoloWindows = 0})
            ' messageerror and accept are property reads without parentheses, listed after the
            ' calls.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *httprequest*.messageerror", .Descrizione = MMain.nt.TR("LUA249"), .SoloWindows = 0})
            ' accept closes the group, which then holds six entries.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = " *value* = *httprequest*.accept", .Descrizione = MMain.nt.TR("LUA250"), .SoloWindows = 0})



            ' Like datauser, datatable, datafield, datarow and tableview, viewrow appears in its
            ' templates as a bare name instead of a starred placeholder. The template text is
            ' returned exactly as written here.
            Cat = "viewrow"
            ' No template in the catalogue returns a *viewrow*, so this group is reached only by
            ' asking for its key directly, not through another group's result placeholder.
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ' backgroundcell, foregroundcell and fieldnamecell have neither parentheses nor an
            ' assignment, so each template is a bare property name.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "viewrow.backgroundcell", .Descrizione = MMain.nt.TR("LUA114"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "viewrow.foregroundcell", .Descrizione = MMain.nt.TR("LUA115"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "viewrow.fieldnamecell", .Descrizione = MMain.nt.TR("LUA116"), .SoloWindows = 0})
            ' getcellvalue is the only viewrow entry with an argument, and it takes a *fieldname*,
            ' as dataview.getvalue does. The group ends with four entries.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "viewrow.getcellvalue(*fieldname*)", .Descrizione = MMain.nt.TR("LUA117"), .SoloWindows = 0})

            ' Result placeholders such as *tableview*, *document* and *notification* match group
            ' keys in this catalogue. Passing that word to this method fetches the commands of the
            ' returned object. For example, ComandiLua("document") returns the list built under
            ' Cat = "document".
            Cat = "dataview"
            ' This is the only Add for the dataview key, even though Cat was first set to dataview
            ' at the top, so it cannot hit the duplicate-key exception.
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ' gguid() is written here as a call with parentheses, unlike the notification gguid
            ' read.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *dataview*.gguid()", .Descrizione = MMain.nt.TR("LUA1"), .SoloWindows = 0})
            ' getvalue and setvalue both address a field by *fieldname*. setvalue, two lines down,
            ' takes the *value* as a second argument.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *dataview*.getvalue(*fieldname*)", .Descrizione = MMain.nt.TR("LUA2"), .SoloWindows = 0})
            ' focus takes the same *fieldname* and has no result prefix.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataview*.focus(*fieldname*)", .Descrizione = MMain.nt.TR("LUA148"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataview*.setvalue(*fieldname*,*value*)", .Descrizione = MMain.nt.TR("LUA3"), .SoloWindows = 0})
            ' enablevalue, backcolorvalue, forecolorvalue and captionvalue each take *fieldname*
            ' first and one setting second, with keys LUA224 and LUA260 to LUA262.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataview*.enablevalue(*fieldname*,*enabled*)", .Descrizione = MMain.nt.TR("LUA224"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataview*.backcolorvalue(*fieldname*,*color*)", .Descrizione = MMain.nt.TR("LUA260"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataview*.forecolorvalue(*fieldname*,*color*)", .Descrizione = MMain.nt.TR("LUA261"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataview*.captionvalue(*fieldname*,*value*)", .Descrizione = MMain.nt.TR("LUA262"), .SoloWindows = 0})
            ' captionsave takes only a *value* and no field name, unlike the per-field commands
            ' before it.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataview*.captionsave(*value*)", .Descrizione = MMain.nt.TR("LUA266"), .SoloWindows = 0})
            ' listtable returns a *list*. The next entry, getatable, returns a *tableview* for one
            ' table name.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*list* = *dataview*.listtable()", .Descrizione = MMain.nt.TR("LUA4"), .SoloWindows = 0})
            ' getatable returns a tableview, whose own commands are in the "tableview" group
            ' below.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*tableview* = *dataview*.getatable(*tablename*)", .Descrizione = MMain.nt.TR("LUA5"), .SoloWindows = 0})
            ' save is written as returning a *value*. datarow.save later uses the same prefix
            ' under its own key, LUA35.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *dataview*.save()", .Descrizione = MMain.nt.TR("LUA6"), .SoloWindows = 0})
            ' showwarning, showconfirm and showerror each take one *message*. None of them has a
            ' result prefix in this group, showconfirm included.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataview*.showwarning(*message*)", .Descrizione = MMain.nt.TR("LUA7"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataview*.showconfirm(*message*)", .Descrizione = MMain.nt.TR("LUA8"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataview*.showerror(*message*)", .Descrizione = MMain.nt.TR("LUA9"), .SoloWindows = 0})
            ' update uses LUA11 while tablename on the next line uses LUA10, so key numbers do not
            ' follow list order.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataview*.update()", .Descrizione = MMain.nt.TR("LUA11"), .SoloWindows = 0})
            ' tablename uses LUA10, the key that tableview.tablename also uses, so both show the
            ' same text.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *dataview*.tablename()", .Descrizione = MMain.nt.TR("LUA10"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *dataview*.modatt()", .Descrizione = MMain.nt.TR("LUA12"), .SoloWindows = 0})
            ' title is a property read here. The document group has its own title entry, written
            ' as an assignment under the key TITLE.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *dataview*.title", .Descrizione = MMain.nt.TR("LUA13"), .SoloWindows = 0})
            ' createdocument takes a *gguidprint*. database.createdocument takes the same first
            ' argument plus *tablename* and *gguid*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*document* = *dataview*.createdocument(*gguidprint*)", .Descrizione = MMain.nt.TR("LUA149"), .SoloWindows = 0})
            ' isnew is the only dataview entry whose result placeholder is *bool*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*bool* = *dataview*.isnew()", .Descrizione = MMain.nt.TR("LUA150"), .SoloWindows = 0})
            ' show and switchdataview are the only dataview entries with SoloWindows = 1. Every
            ' other command in this group is flagged 0.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataview*.show()", .Descrizione = MMain.nt.TR("LUA209"), .SoloWindows = 1})
            ' switchdataview takes *tablename* then *gguid*, the pair that program.newdataview
            ' takes.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataview*.switchdataview(*tablename*,*gguid*)", .Descrizione = MMain.nt.TR("LUA265"), .SoloWindows = 1})
            ' saveenable and actionenable are bare property names with no assignment shown, so the
            ' template does not show whether they are read or set.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataview*.saveenable", .Descrizione = MMain.nt.TR("LUA223"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataview*.actionenable", .Descrizione = MMain.nt.TR("LUA251"), .SoloWindows = 0})

            ' This uses the same translation key, LUA244, as program.newnotification, so both
            ' entries share one description.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*notification* = *dataview*.newnotification()", .Descrizione = MMain.nt.TR("LUA244"), .SoloWindows = 0})
            ' readbarcode returns a *value*. readphoto, on the next line, takes a *fieldname* and
            ' has no result prefix.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *dataview*.readbarcode()", .Descrizione = MMain.nt.TR("LUA245"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataview*.readphoto(*fieldname*)", .Descrizione = MMain.nt.TR("LUA246"), .SoloWindows = 0})

            ' hideuserselector and hideallocator take no arguments. hideatable takes a table name
            ' and a *visible* flag.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataview*.hideuserselector()", .Descrizione = MMain.nt.TR("LUA268"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataview*.hideallocator()", .Descrizione = MMain.nt.TR("LUA269"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataview*.hideatable(*tablename*,*visible*)", .Descrizione = MMain.nt.TR("LUA270"), .SoloWindows = 0})

            ' disableediting is the last dataview entry, so it has the highest index in the list
            ' that ComandiLua("dataview") returns.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataview*.disableediting()", .Descrizione = MMain.nt.TR("LUA281"), .SoloWindows = 0})

            ' dataform objects come from program.newdataform().
            Cat = "dataform"
            ' The key matches the *dataform* result placeholder of program.newdataform.
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ' show is flagged 0 here while dataview.show carries 1. The flag is set per entry, not
            ' per command name.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataform*.show()", .Descrizione = MMain.nt.TR("LUA14"), .SoloWindows = 0})
            ' setheight takes one *value*. formtable has both setheight and setwidth, but dataform
            ' has only setheight.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataform*.setheight(*value*)", .Descrizione = MMain.nt.TR("LUA15"), .SoloWindows = 0})
            ' The addfield commands take *caption*, *tag* and *defaultvalue* in that order, and
            ' addfieldlist inserts *values* before the default. setvalue and getvalue below take
            ' that same *tag* placeholder.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataform*.addfieldtext(*caption*,*tag*,*defaultvalue*)", .Descrizione = MMain.nt.TR("LUA16"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataform*.addfielddate(*caption*,*tag*,*defaultvalue*)", .Descrizione = MMain.nt.TR("LUA17"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataform*.addfieldlist(*caption*,*tag*,*values*,*defaultvalue*)", .Descrizione = MMain.nt.TR("LUA18"), .SoloWindows = 0})
            ' addfieldinteger and addfieldnumber use LUA153 and LUA207, far from the LUA16 to
            ' LUA18 of the other field kinds, so a key number says nothing about list position.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataform*.addfieldinteger(*caption*,*tag*,*defaultvalue*)", .Descrizione = MMain.nt.TR("LUA153"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataform*.addfieldnumber(*caption*,*tag*,*defaultvalue*)", .Descrizione = MMain.nt.TR("LUA207"), .SoloWindows = 0})
            ' closewithx is a property read, as is formtable.closewithx, but the two use different
            ' keys, LUA19 and LUA217.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *dataform*.closewithx", .Descrizione = MMain.nt.TR("LUA19"), .SoloWindows = 0})
            ' settitle takes *title*. formtable.settitle has the same form under LUA218.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataform*.settitle(*title*)", .Descrizione = MMain.nt.TR("LUA20"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataform*.setvalue(*tag*,*value*)", .Descrizione = MMain.nt.TR("LUA21"), .SoloWindows = 0})
            ' getvalue by *tag* is the last dataform entry, which gives the group eleven entries.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *dataform*.getvalue(*tag*)", .Descrizione = MMain.nt.TR("LUA22"), .SoloWindows = 0})

            ' datatable objects come from database.getsql and program.loadspreadsheet. datatable,
            ' tableview, reporttable and formtable reuse LUA23, LUA24 and LUA25 for countrows,
            ' getrows and adddatarow, so one translated text serves all four groups. datatable and
            ' tableview also share LUA180 for deletedatarow.
            Cat = "datatable"
            ' These templates use the bare name datatable, while database.getsql returns
            ' *datatable* between asterisks. The lookup key is the bare lowercase word.
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ' countrows and getrows both return *value*. getrows is not typed as *list*, unlike
            ' dataview.listtable.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = datatable.countrows()", .Descrizione = MMain.nt.TR("LUA23"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = datatable.getrows()", .Descrizione = MMain.nt.TR("LUA24"), .SoloWindows = 0})
            ' adddatarow returns a *datarow*, whose commands are in the datarow group built just
            ' below.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*datarow* = datatable.adddatarow()", .Descrizione = MMain.nt.TR("LUA25"), .SoloWindows = 0})
            ' deletedatarow takes a *datarow* and returns a placeholder spelled *boolean*, while
            ' several other entries use *bool*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*boolean* = datatable.deletedatarow(*datarow*)", .Descrizione = MMain.nt.TR("LUA180"), .SoloWindows = 0})

            ' datafield objects come from database.newdatafield().
            Cat = "datafield"
            ' Five entries follow, all written with the bare name datafield.
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ' getvalue takes no argument and setvalue takes only *value*, unlike the dataview
            ' forms, which also take *fieldname*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = datafield.getvalue()", .Descrizione = MMain.nt.TR("LUA26"), .SoloWindows = 0})
            ' focus uses LUA164, not the LUA148 of dataview.focus, so the two focus commands have
            ' separate descriptions.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "datafield.focus()", .Descrizione = MMain.nt.TR("LUA164"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "datafield.setvalue(*value*)", .Descrizione = MMain.nt.TR("LUA27"), .SoloWindows = 0})
            ' name and type are calls with parentheses, keyed LUA28 and LUA29.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = datafield.name()", .Descrizione = MMain.nt.TR("LUA28"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = datafield.type()", .Descrizione = MMain.nt.TR("LUA29"), .SoloWindows = 0})

            ' datarow objects come from the adddatarow commands of the table groups and from
            ' database.newdatarow. The deletedatarow commands take one back as their argument.
            Cat = "datarow"
            ' The four entries are getvalue, setvalue, tablename and save. Rows address their data
            ' by *columnname*, not *fieldname*.
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = datarow.getvalue(*columnname*)", .Descrizione = MMain.nt.TR("LUA32"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "datarow.setvalue(*columnname*,*value*)", .Descrizione = MMain.nt.TR("LUA33"), .SoloWindows = 0})
            ' tablename here uses LUA34, not the LUA10 that the dataview and tableview tablename
            ' entries use.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = datarow.tablename()", .Descrizione = MMain.nt.TR("LUA34"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = datarow.save()", .Descrizione = MMain.nt.TR("LUA35"), .SoloWindows = 0})

            ' Documents come from dataview.createdocument and database.createdocument. adddocument
            ' here, and email.adddocument and email.bodydocument, each take an existing
            ' *document*.
            Cat = "document"
            ' The group ends with nine entries: adddocument, show, three page properties, title,
            ' gethtml, savepdf and uploadtoserver.
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ' adddocument takes another *document*, so both objects in the call are of the kind
            ' this group describes.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*document*.adddocument(*document*)", .Descrizione = MMain.nt.TR("LUA154"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*document*.show()", .Descrizione = MMain.nt.TR("LUA155"), .SoloWindows = 0})
            ' landscape, pagewidth and pageheight are property reads with the consecutive keys
            ' LUA156 to LUA158.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *document*.landscape", .Descrizione = MMain.nt.TR("LUA156"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *document*.pagewidth", .Descrizione = MMain.nt.TR("LUA157"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *document*.pageheight", .Descrizione = MMain.nt.TR("LUA158"), .SoloWindows = 0})
            ' Setting title and calling savepdf are the only desktop-only entries in this group.
            ' gethtml and uploadtoserver are flagged 0.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*document*.title = *value*", .Descrizione = MMain.nt.TR("TITLE"), .SoloWindows = 1})
            ' gethtml returns the document as a *value*. uploadtoserver returns a *url* and takes
            ' a *filename*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *document*.gethtml()", .Descrizione = MMain.nt.TR("LUA283"), .SoloWindows = 0})
            ' savepdf takes a *pathfile*, the same placeholder used by database.loadfile and
            ' program.newfileinfo.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*document*.savepdf(*pathfile*)", .Descrizione = MMain.nt.TR("LUA288"), .SoloWindows = 1})
            ' uploadtoserver and database.uploadfiletoserver both return *url*, under the keys
            ' LUA289 and LUA290.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*url* = *document*.uploadtoserver(*filename*)", .Descrizione = MMain.nt.TR("LUA289"), .SoloWindows = 0})


            ' tableview repeats the datatable row commands and the dataview message commands under
            ' the same translation keys. Its descriptions cannot differ from those groups without
            ' new keys.
            Cat = "tableview"
            ' tableview is the result of dataview.getatable. Its templates use the bare name
            ' tableview.
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ' update here uses LUA31, not the LUA11 of dataview.update.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "tableview.update()", .Descrizione = MMain.nt.TR("LUA31"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = tableview.countrows()", .Descrizione = MMain.nt.TR("LUA23"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = tableview.getrows()", .Descrizione = MMain.nt.TR("LUA24"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*datarow* = tableview.adddatarow()", .Descrizione = MMain.nt.TR("LUA25"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*boolean* = tableview.deletedatarow(*datarow*)", .Descrizione = MMain.nt.TR("LUA180"), .SoloWindows = 0})
            ' dataview() leads from a tableview back to the dataview group, under key LUA30.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataview* = tableview.dataview()", .Descrizione = MMain.nt.TR("LUA30"), .SoloWindows = 0})
            ' showwarning, showconfirm and showerror use LUA7, LUA8 and LUA9 here, in dataview and
            ' in program alike.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "tableview.showwarning(*message*)", .Descrizione = MMain.nt.TR("LUA7"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "tableview.showconfirm(*message*)", .Descrizione = MMain.nt.TR("LUA8"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "tableview.showerror(*message*)", .Descrizione = MMain.nt.TR("LUA9"), .SoloWindows = 0})
            ' tablename reuses LUA10 from dataview.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = tableview.tablename()", .Descrizione = MMain.nt.TR("LUA10"), .SoloWindows = 0})

            ' The four enable properties are read into *value* and use the consecutive keys LUA253
            ' to LUA256.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = tableview.enableorder", .Descrizione = MMain.nt.TR("LUA253"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = tableview.enableadd", .Descrizione = MMain.nt.TR("LUA254"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = tableview.enableremove", .Descrizione = MMain.nt.TR("LUA255"), .SoloWindows = 0})
            ' enablevalue here is a property with no arguments, while dataview.enablevalue takes a
            ' field name and a flag. The two entries share only the word.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = tableview.enablevalue", .Descrizione = MMain.nt.TR("LUA256"), .SoloWindows = 0})

            ' No template returns a *database*, and these templates use the bare name database.
            Cat = "database"
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = database.name()", .Descrizione = MMain.nt.TR("LUA36"), .SoloWindows = 0})
            ' createtable takes only a *tablename*. createfield, below, takes the same *tablename*
            ' as its first argument.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "database.createtable(*tablename*)", .Descrizione = MMain.nt.TR("LUA37"), .SoloWindows = 0})
            ' createfield takes eight arguments in this fixed order, and this template is the only
            ' place in the catalogue that spells the order out.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "database.createfield(*tablename*,*fieldname*,*fieldlabel*,*fieldtype*,*widthtype*,*panelname*,*editable*,*displayable*)", .Descrizione = MMain.nt.TR("LUA38"), .SoloWindows = 0})
            ' fieldexist and tableexist return *value* and take the same names that createfield
            ' and createtable take.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = database.fieldexist(*tablename*,*fieldname*)", .Descrizione = MMain.nt.TR("LUA39"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = database.tableexist(*tablename*)", .Descrizione = MMain.nt.TR("LUA40"), .SoloWindows = 0})
            ' Here, and in viewcolumn below, the template holds a literal true where others use a
            ' placeholder. The template is shown to the user as written, so the literal is part of
            ' the suggested call.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "database.accessorytable(*tablename*,true)", .Descrizione = MMain.nt.TR("LUA41"), .SoloWindows = 0})
            ' deletedatarowsql takes an *sql* text, while deletedatarow takes a *datarow*. They
            ' use LUA42 and LUA43, not the LUA180 of the table groups.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "database.deletedatarowsql(*sql*)", .Descrizione = MMain.nt.TR("LUA42"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "database.deletedatarow(*datarow*)", .Descrizione = MMain.nt.TR("LUA43"), .SoloWindows = 0})

            ' getsql returns a *datatable*, which leads to the datatable group. setsql has no
            ' result prefix.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*datatable* = database.getsql(*sql*)", .Descrizione = MMain.nt.TR("LUA44"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "database.setsql(*sql*)", .Descrizione = MMain.nt.TR("LUA45"), .SoloWindows = 0})
            ' newdatafield and newdatarow return objects whose commands are in the datafield and
            ' datarow groups. newdatarow also takes a *tablename*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*datafield* = database.newdatafield()", .Descrizione = MMain.nt.TR("LUA46"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*datarow* = database.newdatarow(*tablename*)", .Descrizione = MMain.nt.TR("LUA47"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "database.viewcolumn(*tablename*,*fieldname*,true)", .Descrizione = MMain.nt.TR("LUA48"), .SoloWindows = 0})

            ' addsyncbox takes *tablename* and *gguid*, the same pair that program.newdataview
            ' takes.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "database.addsyncbox(*tablename*,*gguid*)", .Descrizione = MMain.nt.TR("LUA49"), .SoloWindows = 0})

            ' getind takes one *tablename*, returns *value* and uses LUA145.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = database.getind(*tablename*)", .Descrizione = MMain.nt.TR("LUA145"), .SoloWindows = 0})


            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*boolean* = database.dbnull(value)", .Descrizione = MMain.nt.TR("LUA160"), .SoloWindows = 0})
            ' database.createdocument needs *tablename* and *gguid* besides *gguidprint*.
            ' dataview.createdocument takes only *gguidprint*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*document* = database.createdocument(*gguidprint*,*tablename*,*gguid*)", .Descrizione = MMain.nt.TR("LUA161"), .SoloWindows = 0})
            ' iscloud takes no arguments and returns *bool*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*bool* = database.iscloud()", .Descrizione = MMain.nt.TR("LUA162"), .SoloWindows = 0})

            ' The subtable_, list_ and date_ prefixes group related commands by name inside this
            ' one list; they are not catalogue keys. ComandiLua("subtable") therefore returns an
            ' empty list.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "database.subtable_tablename(*tablename*,*fieldname*,*totablename*)", .Descrizione = MMain.nt.TR("LUA50"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "database.subtable_addpairing(*tablename*,*fieldname*,*fromvalue*,*tovalue*)", .Descrizione = MMain.nt.TR("LUA51"), .SoloWindows = 0})
            ' list_addvalue and list_getvalues both take a *listname*. The getter returns a *list*
            ' and uses LUA252, far from the setter's LUA52.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "database.list_addvalue(*listname*,*value*)", .Descrizione = MMain.nt.TR("LUA52"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*list* = database.list_getvalues(*listname*)", .Descrizione = MMain.nt.TR("LUA252"), .SoloWindows = 0})
            ' date_format takes *tablename*, *fieldname* and *format*, in that order.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "database.date_format(*tablename*,*fieldname*,*format*)", .Descrizione = MMain.nt.TR("LUA53"), .SoloWindows = 0})
            ' incrementcounter takes a *gguidcounter* and returns *value*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = database.incrementcounter(*gguidcounter*)", .Descrizione = MMain.nt.TR("LUA208"), .SoloWindows = 0})

            ' loadfile is desktop-only, while uploadfiletoserver on the next line is flagged 0.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*bool* = database.loadfile(*pathfile*,*tablename*,*fieldname*,*gguidrecord*)", .Descrizione = MMain.nt.TR("LUA284"), .SoloWindows = 1})
            ' uploadfiletoserver takes *gguidfile* and *fieldname* and returns a *url*, like
            ' document.uploadtoserver.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*url* = database.uploadfiletoserver(*gguidfile*,*fieldname*)", .Descrizione = MMain.nt.TR("LUA290"), .SoloWindows = 0})

            ' output holds two entries, print and clear, both without a result prefix.
            Cat = "output"
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "output.print(*value*)", .Descrizione = MMain.nt.TR("LUA54"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "output.clear()", .Descrizione = MMain.nt.TR("LUA55"), .SoloWindows = 0})

            ' The desktop-only utility commands are the three file dialogs, regex, crlf,
            ' savestringtofile, escapehtml and the two directory listings. All date, string and
            ' number helpers are flagged 0.
            Cat = "utility"
            ' No template returns a *utility*, and these templates use the bare name.
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ' savefiledialog and openfiledialog take *title*, *filter* and *filename* in that
            ' order and return a *path*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*path* = utility.savefiledialog(*title*,*filter*,*filename*)", .Descrizione = MMain.nt.TR("LUA56"), .SoloWindows = 1})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*path* = utility.openfiledialog(*title*,*filter*,*filename*)", .Descrizione = MMain.nt.TR("LUA57"), .SoloWindows = 1})
            ' openfolderdialog takes no arguments and also returns *path*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*path* = utility.openfolderdialog()", .Descrizione = MMain.nt.TR("LUA58"), .SoloWindows = 1})
            ' tid, gguid and getnow take no arguments. tidtotimestamp, further down, takes a
            ' placeholder named *tid*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.tid()", .Descrizione = MMain.nt.TR("LUA59"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.gguid()", .Descrizione = MMain.nt.TR("LUA60"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.getnow()", .Descrizione = MMain.nt.TR("LUA61"), .SoloWindows = 0})
            ' formatdate takes a *timestamp* and a *format*. The date part readers and the dateadd
            ' commands below also take *timestamp*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.formatdate(*timestamp*,*format*)", .Descrizione = MMain.nt.TR("LUA62"), .SoloWindows = 0})
            ' formatnum takes the number and a *numberdecimal* count.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.formatnum(*number*,*numberdecimal*)", .Descrizione = MMain.nt.TR("LUA63"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.datetostring(*timestamp*)", .Descrizione = MMain.nt.TR("LUA64"), .SoloWindows = 0})
            ' urlencode sits among the date commands in the list but takes a *link*, not a
            ' timestamp. List order is only line order.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.urlencode(*link*)", .Descrizione = MMain.nt.TR("LUA181"), .SoloWindows = 0})
            ' The date part readers run from seconds up to years with keys LUA176, LUA177 and
            ' LUA178, then LUA165 to LUA167, so list order and key order differ.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.datesecond(*timestamp*)", .Descrizione = MMain.nt.TR("LUA176"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.dateminute(*timestamp*)", .Descrizione = MMain.nt.TR("LUA177"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.datehour(*timestamp*)", .Descrizione = MMain.nt.TR("LUA178"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.dateday(*timestamp*)", .Descrizione = MMain.nt.TR("LUA165"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.datemonth(*timestamp*)", .Descrizione = MMain.nt.TR("LUA166"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.dateyear(*timestamp*)", .Descrizione = MMain.nt.TR("LUA167"), .SoloWindows = 0})
            ' datedayofweek uses LUA222, apart from the other date part keys.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.datedayofweek(*timestamp*)", .Descrizione = MMain.nt.TR("LUA222"), .SoloWindows = 0})
            ' createdate takes six parts from years down to seconds. The dateadd commands that
            ' follow each take a timestamp and a count and return a new *timestamp*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.createdate(*years*,*months*,*days*,*hours*,*minutes*,*seconds*)", .Descrizione = MMain.nt.TR("LUA175"), .SoloWindows = 0})
            ' datediffminutes takes the start timestamp first and the end timestamp second.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.datediffminutes(*timestampstart*,*timestampend*)", .Descrizione = MMain.nt.TR("LUA179"), .SoloWindows = 0})
            ' The six dateadd commands use LUA168 to LUA173 in the order days, months, years,
            ' hours, minutes, seconds.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*timestamp* = utility.dateadddays(*timestamp*,*number*)", .Descrizione = MMain.nt.TR("LUA168"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*timestamp* = utility.dateaddmonths(*timestamp*,*number*)", .Descrizione = MMain.nt.TR("LUA169"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*timestamp* = utility.dateaddyears(*timestamp*,*number*)", .Descrizione = MMain.nt.TR("LUA170"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*timestamp* = utility.dateaddhours(*timestamp*,*number*)", .Descrizione = MMain.nt.TR("LUA171"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*timestamp* = utility.dateaddminutes(*timestamp*,*number*)", .Descrizione = MMain.nt.TR("LUA172"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*timestamp* = utility.dateaddseconds(*timestamp*,*number*)", .Descrizione = MMain.nt.TR("LUA173"), .SoloWindows = 0})
            ' tidtotimestamp takes the *tid* placeholder and returns *value*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.tidtotimestamp(*tid*)", .Descrizione = MMain.nt.TR("LUA65"), .SoloWindows = 0})
            ' isnum, convap and convi each take one *value*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.isnum(*value*)", .Descrizione = MMain.nt.TR("LUA66"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.convap(*value*)", .Descrizione = MMain.nt.TR("LUA67"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.convi(*value*)", .Descrizione = MMain.nt.TR("LUA174"), .SoloWindows = 0})
            ' stringwithspace takes a *value* and a *space* argument.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.stringwithspace(*value*,*space*)", .Descrizione = MMain.nt.TR("LUA68"), .SoloWindows = 0})
            ' stringreplace takes *expression*, *find* and *replacement* in that order.
            ' stringtrim, next, takes only the *expression*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.stringreplace(*expression*,*find*,*replacement*)", .Descrizione = MMain.nt.TR("LUA69"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.stringtrim(*expression*)", .Descrizione = MMain.nt.TR("LUA70"), .SoloWindows = 0})

            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*list* = utility.regex(*expression*,*value*)", .Descrizione = MMain.nt.TR("LUA180"), .SoloWindows = 1})

            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "utility.crlf()", .Descrizione = MMain.nt.TR("LUA211"), .SoloWindows = 1})
            ' savestringtofile takes the *path* first and the *value* second.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "utility.savestringtofile(*path*,*value*)", .Descrizione = MMain.nt.TR("LUA212"), .SoloWindows = 1})


            ' escapehtml returns *value*. The two directory listings after it each take a *path*
            ' and return *list*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = utility.escapehtml(*value*)", .Descrizione = MMain.nt.TR("LUA282"), .SoloWindows = 1})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*list* = utility.listfiledirectory(*path*)", .Descrizione = MMain.nt.TR("LUA285"), .SoloWindows = 1})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*list* = utility.listdirectory(*path*)", .Descrizione = MMain.nt.TR("LUA286"), .SoloWindows = 1})

            ' email objects come from program.newemail(). The connection settings and message
            ' fields are written as assignments with the object on the left, not as calls.
            Cat = "email"
            ' The object placeholder *email* matches the result of program.newemail.
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ' portserver expects an *integer* and enablessl a *bool*. The other setters in this
            ' run take *value*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*email*.username = *value*", .Descrizione = MMain.nt.TR("LUA188"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*email*.password = *value*", .Descrizione = MMain.nt.TR("LUA189"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*email*.smtpserver = *value*", .Descrizione = MMain.nt.TR("LUA190"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*email*.portserver = *integer*", .Descrizione = MMain.nt.TR("LUA191"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*email*.enablessl = *bool*", .Descrizione = MMain.nt.TR("LUA192"), .SoloWindows = 0})
            ' subject, body, sendfrom and sendto use LUA193 to LUA196 in line order.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*email*.subject = *value*", .Descrizione = MMain.nt.TR("LUA193"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*email*.body = *value*", .Descrizione = MMain.nt.TR("LUA194"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*email*.sendfrom = *value*", .Descrizione = MMain.nt.TR("LUA195"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*email*.sendto = *value*", .Descrizione = MMain.nt.TR("LUA196"), .SoloWindows = 0})
            ' messageerror appears in both email and httprequest, under different keys, LUA197 and
            ' LUA249.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *email*.messageerror", .Descrizione = MMain.nt.TR("LUA197"), .SoloWindows = 0})
            ' adddocument takes a *document* and a *filename*, unlike document.adddocument, which
            ' takes only the document.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*email*.adddocument(*document*,*filename*)", .Descrizione = MMain.nt.TR("LUA198"), .SoloWindows = 0})

            ' bodydocument and addfile are the only desktop-only email entries. adddocument, the
            ' cc and bcc commands, the clear commands and send are flagged 0.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*email*.bodydocument= *document*", .Descrizione = MMain.nt.TR("LUA213"), .SoloWindows = 1})


            ' addfile takes a *path* rather than a *document*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*email*.addfile(*path*)", .Descrizione = MMain.nt.TR("LUA199"), .SoloWindows = 1})
            ' addcc and addbcc each take a *mail*. The matching clearcc and clearbcc below take no
            ' arguments.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*email*.addcc(*mail*)", .Descrizione = MMain.nt.TR("LUA200"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*email*.addbcc(*mail*)", .Descrizione = MMain.nt.TR("LUA201"), .SoloWindows = 0})
            ' cleardocument and clearfile pair by name with adddocument and addfile, and both take
            ' no arguments.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*email*.cleardocument()", .Descrizione = MMain.nt.TR("LUA202"), .SoloWindows = 0})


            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*email*.clearfile()", .Descrizione = MMain.nt.TR("LUA203"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*email*.clearcc()", .Descrizione = MMain.nt.TR("LUA204"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*email*.clearbcc()", .Descrizione = MMain.nt.TR("LUA205"), .SoloWindows = 0})
            ' send is the last email entry and the only one whose result is *bool*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*bool* = *email*.send()", .Descrizione = MMain.nt.TR("LUA206"), .SoloWindows = 0})


            ' program is the entry group. Its new and load commands create the objects whose
            ' commands are in the dataform, dataview, fileinfo, email, formtable, datauser,
            ' httprequest, xmldocument and notification groups.
            Cat = "program"
            ' No template returns a *program*, and these templates use the bare name.
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = program.type()", .Descrizione = MMain.nt.TR("LUA71"), .SoloWindows = 0})
            ' Each new command's result placeholder names the group of the new object. For
            ' example, *dataform* leads to ComandiLua("dataform").
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataform* = program.newdataform()", .Descrizione = MMain.nt.TR("LUA72"), .SoloWindows = 0})
            ' newdataview takes *tablename* and *gguid*, the pair that switchdataview and
            ' showdataview also take.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*dataview* = program.newdataview(*tablename*,*gguid*)", .Descrizione = MMain.nt.TR("LUA73"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*fileinfo* = program.newfileinfo(*pathfile*)", .Descrizione = MMain.nt.TR("LUA74"), .SoloWindows = 0})
            ' newemail uses the key LUA187B, which has a letter suffix and is a different key from
            ' the LUA187 of getusercategory.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*email* = program.newemail()", .Descrizione = MMain.nt.TR("LUA187B"), .SoloWindows = 0})
            ' newformtable returns *formtable*, and the formtable group is built near the end of
            ' the catalogue.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*formtable* = program.newformtable()", .Descrizione = MMain.nt.TR("LUA219"), .SoloWindows = 0})

            ' newdatauser and searchdatauser return a *datauser*, whose commands are the
            ' "datauser" group at the top.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*datauser* = program.newdatauser(*username*)", .Descrizione = MMain.nt.TR("LUA274"), .SoloWindows = 0})
            ' searchdatauser takes a *value*, while newdatauser takes a *username*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*datauser* = program.searchdatauser(*value*)", .Descrizione = MMain.nt.TR("LUA275"), .SoloWindows = 0})

            ' newhttprequest takes no arguments.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*httprequest* = program.newhttprequest()", .Descrizione = MMain.nt.TR("LUA184"), .SoloWindows = 1})


            ' refreshsection takes a *tablename* and has no result prefix.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "program.refreshsection(*tablename*)", .Descrizione = MMain.nt.TR("LUA75"), .SoloWindows = 0})
            ' The four list commands return *list* under LUA76 to LUA79: local users, global
            ' users, database names and database paths.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*list* = program.listlocalusers()", .Descrizione = MMain.nt.TR("LUA76"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*list* = program.listglobalusers()", .Descrizione = MMain.nt.TR("LUA77"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*list* = program.listnamedatabases()", .Descrizione = MMain.nt.TR("LUA78"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*list* = program.listpathdatabases()", .Descrizione = MMain.nt.TR("LUA79"), .SoloWindows = 0})

            ' These user queries mirror the datauser group and reuse its translation keys (LUA111,
            ' LUA187, LUA112, LUA271 to LUA273), so both lists change together when a translation
            ' changes.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = program.getusername()", .Descrizione = MMain.nt.TR("LUA111"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = program.getusercategory()", .Descrizione = MMain.nt.TR("LUA187"), .SoloWindows = 0})

            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*number* = program.getuserid()", .Descrizione = MMain.nt.TR("LUA112"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*string* = program.getstringuserid()", .Descrizione = MMain.nt.TR("LUA112"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = program.getownerusername()", .Descrizione = MMain.nt.TR("279"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = program.getownerid()", .Descrizione = MMain.nt.TR("280"), .SoloWindows = 0})

            ' useradmin and usertoken use LUA113 and LUA182, keys that the datauser group does not
            ' use.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = program.useradmin()", .Descrizione = MMain.nt.TR("LUA113"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = program.usertoken()", .Descrizione = MMain.nt.TR("LUA182"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = program.usereasy()", .Descrizione = MMain.nt.TR("LUA271"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = program.userinitials()", .Descrizione = MMain.nt.TR("LUA272"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = program.userdisplayname()", .Descrizione = MMain.nt.TR("LUA273"), .SoloWindows = 0})

            ' openurl uses the plain key OPENURL, as document.title uses TITLE, rather than a
            ' LUA-numbered key.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "program.openurl(*url*)", .Descrizione = MMain.nt.TR("OPENURL"), .SoloWindows = 0})


            ' newxmldocument and both loadxmldocument forms return an *xmldocument*, whose
            ' commands are in the group of that name.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*xmldocument* = program.newxmldocument()", .Descrizione = MMain.nt.TR("LUA80"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*xmldocument* = program.loadxmldocument(*path*)", .Descrizione = MMain.nt.TR("LUA81"), .SoloWindows = 0})
            ' The argument-less loadxmldocument has its own key, LUA82. Nothing checks for
            ' repeated command names within a group, so different argument forms appear as
            ' separate entries.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*xmldocument* = program.loadxmldocument()", .Descrizione = MMain.nt.TR("LUA82"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "program.showwarning(*message*)", .Descrizione = MMain.nt.TR("LUA7"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "program.showconfirm(*message*)", .Descrizione = MMain.nt.TR("LUA8"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "program.showerror(*message*)", .Descrizione = MMain.nt.TR("LUA9"), .SoloWindows = 0})
            ' showinputbox takes *message*, *defaultvalue* and *ispassword*, and showmessagebox
            ' takes *message*, *stylebutton* and *styleicon*. Both return *value*, unlike the
            ' three message calls above.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = program.showinputbox(*message*,*defaultvalue*,*ispassword*)", .Descrizione = MMain.nt.TR("LUA220"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = program.showmessagebox(*message*,*stylebutton*,*styleicon*)", .Descrizione = MMain.nt.TR("LUA221"), .SoloWindows = 0})

            ' The geocoding commands return *list*. geocoding takes an address string,
            ' geocodingreverse a latitude and longitude pair, and geolocation nothing.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*list* = program.geocoding(*address_string*)", .Descrizione = MMain.nt.TR("LUA108"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*list* = program.geocodingreverse(*lat*,*lng*)", .Descrizione = MMain.nt.TR("LUA109"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*list* = program.geolocation()", .Descrizione = MMain.nt.TR("LUA110"), .SoloWindows = 0})

            ' forcesync takes no arguments and has no result prefix.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "program.forcesync()", .Descrizione = MMain.nt.TR("LUA163"), .SoloWindows = 0})
            ' loadspreadsheet returns *datatable*, the same result type as database.getsql, and it
            ' is flagged 1.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*datatable* = program.loadspreadsheet(*pathfile*)", .Descrizione = MMain.nt.TR("LUA183"), .SoloWindows = 1})
            ' showdataview takes *tablename* and *gguid* and has no result prefix, while
            ' newdataview returns a *dataview*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "program.showdataview(*tablename*,*gguid*)", .Descrizione = MMain.nt.TR("LUA210"), .SoloWindows = 0})

            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*notification* = program.newnotification()", .Descrizione = MMain.nt.TR("LUA244"), .SoloWindows = 0})

            ' isallowed takes a *permission*. isallowedcategory adds *categories* after it.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = program.isallowed(*permission*)", .Descrizione = MMain.nt.TR("LUA225"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = program.isallowedcategory(*permission*,*categories*)", .Descrizione = MMain.nt.TR("LUA226"), .SoloWindows = 0})
            ' insertcart takes four arguments ending in *qty*. The cartaction group exposes qty as
            ' a property read.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "program.insertcart(*tablename*,*gguid*,*ggiudvariant*,*qty*)", .Descrizione = MMain.nt.TR("LUA267"), .SoloWindows = 0})

            ' This group is reached from newxmldocument and both loadxmldocument forms in the
            ' program group.
            Cat = "xmldocument"
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ' appendchild with one *element* uses LUA83. The two-argument form on the next entry
            ' uses LUA84.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*xmldocument*.appendchild(*element*)", .Descrizione = MMain.nt.TR("LUA83"), .SoloWindows = 0})
            ' Two appendchild forms with different argument counts are listed side by side, as are
            ' the two createelement and createattribute forms below. The two createattribute
            ' entries share LUA89.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*xmldocument*.appendchild(*target*,*data*)", .Descrizione = MMain.nt.TR("LUA84"), .SoloWindows = 0})
            ' The one-name createelement and the three-argument form with *prefix* and *url* use
            ' separate keys, LUA85 and LUA86.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*xmlelement* = *xmldocument*.createelement(*elementname*)", .Descrizione = MMain.nt.TR("LUA85"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*xmlelement* = *xmldocument*.createelement(*prefix*,*elementname*,*url*)", .Descrizione = MMain.nt.TR("LUA86"), .SoloWindows = 0})
            ' getelementbyname and getelementsbyname differ by one letter. Both are typed as
            ' returning *xmlelement*, under LUA87 and LUA88.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*xmlelement* = *xmldocument*.getelementbyname(*elementname*)", .Descrizione = MMain.nt.TR("LUA87"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*xmlelement* = *xmldocument*.getelementsbyname(*elementname*)", .Descrizione = MMain.nt.TR("LUA88"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*xmlattribute* = *xmldocument*.createattribute(*attributename*)", .Descrizione = MMain.nt.TR("LUA89"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*xmlattribute* = *xmldocument*.createattribute(*prefix*,*attributename*,*url*)", .Descrizione = MMain.nt.TR("LUA89"), .SoloWindows = 0})


            ' save takes a *filename* and closes the xmldocument group at nine entries.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*xmldocument*.save(*filename*)", .Descrizione = MMain.nt.TR("LUA90"), .SoloWindows = 0})

            ' The key matches the *xmlelement* placeholder returned by createelement and the
            ' getelement commands.
            Cat = "xmlelement"
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ' appendattribute and removeattribute take an *xmlattribute*, which is made by
            ' xmldocument.createattribute.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*list* = *xmlelement*.getattributes()", .Descrizione = MMain.nt.TR("LUA91"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*xmlelement*.appendattribute(*xmlattribute*)", .Descrizione = MMain.nt.TR("LUA92"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*xmlelement*.removeattribute(*xmlattribute*)", .Descrizione = MMain.nt.TR("LUA93"), .SoloWindows = 0})
            ' appendchild here takes an *xmlelement*, while xmldocument.appendchild takes
            ' *element*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*xmlelement*.appendchild(*xmlelement*)", .Descrizione = MMain.nt.TR("LUA94"), .SoloWindows = 0})
            ' setvalue and getvalue use LUA95 and LUA96. xmlattribute has its own pair, LUA99 and
            ' LUA100.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*xmlelement*.setvalue(*value*)", .Descrizione = MMain.nt.TR("LUA95"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *xmlelement*.getvalue()", .Descrizione = MMain.nt.TR("LUA96"), .SoloWindows = 0})
            ' The element-level getelement forms use LUA97 and LUA98, separate from the
            ' document-level LUA87 and LUA88.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*xmlelement* = *xmlelement*.getelementbyname(*elementname*)", .Descrizione = MMain.nt.TR("LUA97"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*xmlelement* = *xmlelement*.getelementsbyname(*elementname*)", .Descrizione = MMain.nt.TR("LUA98"), .SoloWindows = 0})

            ' xmlattribute holds two entries, setvalue and getvalue.
            Cat = "xmlattribute"
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*xmlattribute*.setvalue(*value*)", .Descrizione = MMain.nt.TR("LUA99"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *xmlattribute*.getvalue()", .Descrizione = MMain.nt.TR("LUA100"), .SoloWindows = 0})

            ' fileinfo objects come from program.newfileinfo(), which is flagged 0, while every
            ' command in this group is flagged 1.
            Cat = "fileinfo"
            ' Four entries follow, each a call that returns *value*.
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *fileinfo*.name()", .Descrizione = MMain.nt.TR("LUA101"), .SoloWindows = 1})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *fileinfo*.dimension()", .Descrizione = MMain.nt.TR("LUA102"), .SoloWindows = 1})
            ' convertfiletobase64 and convertfiletobase64zip are separate entries, keyed LUA103
            ' and LUA104.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *fileinfo*.convertfiletobase64()", .Descrizione = MMain.nt.TR("LUA103"), .SoloWindows = 1})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *fileinfo*.convertfiletobase64zip()", .Descrizione = MMain.nt.TR("LUA104"), .SoloWindows = 1})

            ' errorn holds two property reads, errorcode and errormessage, written without
            ' parentheses or an assignment.
            Cat = "errorn"
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "errorn.errorcode", .Descrizione = MMain.nt.TR("LUA105"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "errorn.errormessage", .Descrizione = MMain.nt.TR("LUA106"), .SoloWindows = 0})

            ' table.insert belongs to Lua's standard table library, which MoonSharp provides. It
            ' is listed so that it appears next to the host objects.
            Cat = "table"
            ' This group holds a single entry.
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ' Its *table* argument is the same placeholder that httprequest.sendpost takes.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "table.insert(*table*,*object*)", .Descrizione = MMain.nt.TR("LUA107"), .SoloWindows = 0})

            ' reporttable and formtable share the column and row translation keys LUA118 to
            ' LUA126. The formtable forms add a trailing *editable* argument, placed after
            ' *precision* and *sum* for number and currency columns, yet both groups show the same
            ' description text.
            Cat = "reporttable"
            ' reporttable uses the bare name in its templates, while formtable uses *formtable*
            ' between asterisks.
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ' clearcolumns and clearrows take no arguments.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "reporttable.clearcolumns()", .Descrizione = MMain.nt.TR("LUA118"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "reporttable.clearrows()", .Descrizione = MMain.nt.TR("LUA119"), .SoloWindows = 0})
            ' Column commands take *fieldname*, *caption*, *width* and *visible*. The number and
            ' currency forms add *precision* and *sum*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "reporttable.addtextcolumn(*fieldname*,*caption*,*width*,*visible*)", .Descrizione = MMain.nt.TR("LUA120"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "reporttable.addcheckcolumn(*fieldname*,*caption*,*width*,*visible*)", .Descrizione = MMain.nt.TR("LUA121"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "reporttable.adddatecolumn(*fieldname*,*caption*,*width*,*visible*)", .Descrizione = MMain.nt.TR("LUA122"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "reporttable.addhourcolumn(*fieldname*,*caption*,*width*,*visible*)", .Descrizione = MMain.nt.TR("LUA123"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "reporttable.adddatehourcolumn(*fieldname*,*caption*,*width*,*visible*)", .Descrizione = MMain.nt.TR("LUA124"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "reporttable.addnumbercolumn(*fieldname*,*caption*,*width*,*visible*,*precision*,*sum*)", .Descrizione = MMain.nt.TR("LUA125"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "reporttable.addcurrencycolumn(*fieldname*,*caption*,*width*,*visible*,*precision*,*sum*)", .Descrizione = MMain.nt.TR("LUA126"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = reporttable.countrows()", .Descrizione = MMain.nt.TR("LUA23"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = reporttable.getrows()", .Descrizione = MMain.nt.TR("LUA24"), .SoloWindows = 0})
            ' reporttable ends with twelve entries and, unlike formtable, has no show command.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*datarow* = reporttable.adddatarow()", .Descrizione = MMain.nt.TR("LUA25"), .SoloWindows = 0})

            ' formtable objects come from program.newformtable().
            Cat = "formtable"
            ' formtable holds seventeen entries once this group is complete.
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*formtable*.clearcolumns()", .Descrizione = MMain.nt.TR("LUA118"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*formtable*.clearrows()", .Descrizione = MMain.nt.TR("LUA119"), .SoloWindows = 0})
            ' Here *editable* is the fifth argument of the text, check, date, hour and datehour
            ' column forms.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*formtable*.addtextcolumn(*fieldname*,*caption*,*width*,*visible*,*editable*)", .Descrizione = MMain.nt.TR("LUA120"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*formtable*.addcheckcolumn(*fieldname*,*caption*,*width*,*visible*,*editable*)", .Descrizione = MMain.nt.TR("LUA121"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*formtable*.adddatecolumn(*fieldname*,*caption*,*width*,*visible*,*editable*)", .Descrizione = MMain.nt.TR("LUA122"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*formtable*.addhourcolumn(*fieldname*,*caption*,*width*,*visible*,*editable*)", .Descrizione = MMain.nt.TR("LUA123"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*formtable*.adddatehourcolumn(*fieldname*,*caption*,*width*,*visible*,*editable*)", .Descrizione = MMain.nt.TR("LUA124"), .SoloWindows = 0})
            ' For number and currency columns, *editable* is the seventh argument, after
            ' *precision* and *sum*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*formtable*.addnumbercolumn(*fieldname*,*caption*,*width*,*visible*,*precision*,*sum*,*editable*)", .Descrizione = MMain.nt.TR("LUA125"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*formtable*.addcurrencycolumn(*fieldname*,*caption*,*width*,*visible*,*precision*,*sum*,*editable*)", .Descrizione = MMain.nt.TR("LUA126"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *formtable*.countrows()", .Descrizione = MMain.nt.TR("LUA23"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *formtable*.getrows()", .Descrizione = MMain.nt.TR("LUA24"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*datarow* = *formtable*.adddatarow()", .Descrizione = MMain.nt.TR("LUA25"), .SoloWindows = 0})
            ' show, setheight, setwidth, closewithx and settitle use LUA214 to LUA218 in line
            ' order.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*formtable*.show()", .Descrizione = MMain.nt.TR("LUA214"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*formtable*.setheight(*value*)", .Descrizione = MMain.nt.TR("LUA215"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*formtable*.setwidth(*value*)", .Descrizione = MMain.nt.TR("LUA216"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = *formtable*.closewithx", .Descrizione = MMain.nt.TR("LUA217"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*formtable*.settitle(*title*)", .Descrizione = MMain.nt.TR("LUA218"), .SoloWindows = 0})

            ' Every row except addcategoryrow is added with a *key*, and getvalue and setvalue
            ' take that same key.
            Cat = "filtertable"
            ' filtertable uses the bare name and holds eleven entries.
            ElencoComandiLUA.Add(Cat, New List(Of TipComandoLua))
            ' clear takes no arguments and uses LUA127.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "filtertable.clear()", .Descrizione = MMain.nt.TR("LUA127"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "filtertable.addcategoryrow(*caption*)", .Descrizione = MMain.nt.TR("LUA128"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "filtertable.adddaterow(*key*,*caption*)", .Descrizione = MMain.nt.TR("LUA129"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "filtertable.addcheckrow(*key*,*caption*)", .Descrizione = MMain.nt.TR("LUA130"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "filtertable.addintegerrow(*key*,*caption*)", .Descrizione = MMain.nt.TR("LUA131"), .SoloWindows = 0})
            ' addnumberrow adds a *precision* after the caption. addsubtablerow adds *tablename*
            ' and *filter*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "filtertable.addnumberrow(*key*,*caption*,*precision*)", .Descrizione = MMain.nt.TR("LUA132"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "filtertable.addtextrow(*key*,*caption*)", .Descrizione = MMain.nt.TR("LUA133"), .SoloWindows = 0})
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "filtertable.addsubtablerow(*key*,*caption*,*tablename*,*filter*)", .Descrizione = MMain.nt.TR("LUA134"), .SoloWindows = 0})
            ' addlistrow takes *values* as its third argument, as dataform.addfieldlist also does.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "filtertable.addlistrow(*key*,*caption*,*values*)", .Descrizione = MMain.nt.TR("LUA135"), .SoloWindows = 0})
            ' getvalue and setvalue are the only filtertable entries that neither add nor clear
            ' rows. Both take the row *key*.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "*value* = filtertable.getvalue(*key*)", .Descrizione = MMain.nt.TR("LUA136"), .SoloWindows = 0})
            ' This is the last Add of the build. The End If below closes the block that runs only
            ' while the dictionary is empty.
            ElencoComandiLUA(Cat).Add(New TipComandoLua With {.Comando = "filtertable.setvalue(*key*,*value*)", .Descrizione = MMain.nt.TR("LUA137"), .SoloWindows = 0})

        End If
        ' The requested name is lowercased before the lookup, so "DataView" and "dataview" find
        ' the same group. A name with no group, such as "customer", falls through to the empty
        ' list.
        If ElencoComandiLUA.ContainsKey(LCase(Oggetto)) = True Then
            ' This returns the cached list itself, not a copy. Anything the caller adds, removes
            ' or reorders stays in the catalogue for every later call.
            Return ElencoComandiLUA(LCase(Oggetto))
        Else
            ' A new empty list is made on every miss, so a caller that adds to it cannot alter the
            ' catalogue.
            Return New List(Of TipComandoLua)
        End If
    End Function
End Class
