' Regenerates the site's client-side files on disk from the page's appearance settings: one shared
' JavaScript file with tab, search and sliding-panel functions, three small resize scripts, two
' stylesheets and seven one-pixel-wide gradient PNGs. Build does all of this in one pass. It
' reuses eiwritefilecontents as a buffer that is reset at the start of each text file and written
' out with File.WriteAllText. The header height and the derived content offset are worked out
' before the resize scripts and the main stylesheet are built, because both embed those numbers.
' The four background orientation settings are rewritten in place into CSS fragments before the
' stylesheet uses them, and the old gradient images are deleted and redrawn last.
Imports System.IO
Imports System.Web.UI.WebControls
Imports System.Drawing
Imports System.Drawing.Imaging

Partial Public Class eibuild
    Inherits System.Web.UI.Page

    ''' <summary>
    ''' Each output goes to a fixed file name under this page's folder, so running Build again
    ''' replaces the previous outputs in place rather than adding new ones. An exception from a file
    ''' write, a delete, a colour parse or an image call ends Build at that step. Files written
    ''' before that step stay updated, later ones keep their old contents or stay deleted, and the
    ''' build label is not marked with its suffix.
    ''' </summary>
    Protected Sub Build()

        ' This is the physical path of this page's folder. Image names are appended after a path
        ' separator, so they are taken relative to this folder and may include subfolders.
        Dim eiasffolder As String = MapPath(".")

        ' The generated selecttab swaps ids among the single-level menu tabs. The element that
        ' currently carries the id eisinglelevelmenutabnoactive gets its className as its id, and
        ' the clicked element takes that id. A tab only gets its own id back if its className
        ' equals that id, and exactly one element must hold the special id when selecttab runs.
        ' The stylesheet gives that id the on-state images, so it marks the selected tab.
        eiwritefilecontents = "function selecttab(id){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if (document.getElementById('eisinglelevelmenudiv1') != null) {" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eisinglelevelmenutabnoactive').id=document.getElementById('eisinglelevelmenutabnoactive').className; " & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById(id).id='eisinglelevelmenutabnoactive'; " & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & vbNewLine
        ' Joins the second search box, the first dropdown, the third box, the second dropdown and
        ' the fourth box into eisearchvalue1 with nothing between them, so any spacing has to come
        ' from the dropdown values themselves. Example: cat, ' AND ', dog, '' and '' give cat AND
        ' dog. Nothing happens when eisearchvalue2 is absent.
        eiwritefilecontents = eiwritefilecontents & "function eisetsearchvalfromadv(){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if (document.getElementById('eisearchvalue2') != null) {" & vbNewLine
        ' x is assigned without var, so it is a page-wide variable shared with the other generated
        ' functions that use x. Each of them assigns it before appending, so no function depends
        ' on a value left by another.
        eiwritefilecontents = eiwritefilecontents & "x = document.getElementById('eisearchvalue2').value;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "x += document.getElementById('eisearchdropdownlist1').value;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "x += document.getElementById('eisearchvalue3').value;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "x += document.getElementById('eisearchdropdownlist2').value;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "x += document.getElementById('eisearchvalue4').value;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eisearchvalue1').value = x;" & vbNewLine
        ' eibardiv2heightadj copies eisearchvalue1 back into eisearchvalue2. After this call the
        ' second box therefore holds the whole joined string instead of just what was typed there.
        eiwritefilecontents = eiwritefilecontents & "eibardiv2heightadj();" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & vbNewLine
        ' Phrase variant: only eisearchvalue2 is used. Every double quote inside it is dropped,
        ' and the result is wrapped in a single pair of quotes in eisearchvalue1. Example: say
        ' "hi" now becomes a quoted phrase reading say hi now.
        eiwritefilecontents = eiwritefilecontents & "function eisetsearchvalfromadv2(){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if (document.getElementById('eisearchvalue2') != null) {" & vbNewLine
        ' Chr(34) is the double-quote character. Placing it between single quotes makes the
        ' generated statement x = '"', which starts the phrase with its opening quote.
        eiwritefilecontents = eiwritefilecontents & "x = '" & Chr(34) & "'" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "origString = document.getElementById('eisearchvalue2').value;  " & vbNewLine
        ' The g flag removes every double quote. Example: a"b"c becomes abc, and wrapped in quotes
        ' it is "abc".
        eiwritefilecontents = eiwritefilecontents & "newString = origString.replace(/" & Chr(34) & "/g,'');" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "x += newString;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "x += '" & Chr(34) & "';" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eisearchvalue1').value = x;" & vbNewLine
        ' When eibardiv2heightadj copies the quoted phrase back, it removes the first two double
        ' quotes. The second box gets the bare text again while eisearchvalue1 keeps the quoted
        ' form.
        eiwritefilecontents = eiwritefilecontents & "eibardiv2heightadj();" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & vbNewLine
        ' Resets every advanced-search field to empty text and unchecks eisearchcheckbox1. Unlike
        ' the setters above, this function has no null test, so all seven of these ids must be
        ' present on the page; the first missing one raises a script error and stops the reset.
        eiwritefilecontents = eiwritefilecontents & "function eiclearadvsearch(){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eisearchvalue1').value = '' ;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eisearchvalue2').value = '' ;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eisearchdropdownlist1').value = '' ;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eisearchvalue3').value = '' ;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eisearchdropdownlist2').value = '' ;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eisearchvalue4').value = '' ;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eisearchcheckbox1').checked = false ;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & vbNewLine
        ' The f-suffixed functions have the same bodies as eisetsearchvalfromadv,
        ' eisetsearchvalfromadv2 and eiclearadvsearch. They read the same element ids, and the two
        ' setters still finish with eibardiv2heightadj rather than eibardiv2heightadjf.
        eiwritefilecontents = eiwritefilecontents & "function eisetsearchvalfromadvf(){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if (document.getElementById('eisearchvalue2') != null) {" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "x = document.getElementById('eisearchvalue2').value;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "x += document.getElementById('eisearchdropdownlist1').value;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "x += document.getElementById('eisearchvalue3').value;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "x += document.getElementById('eisearchdropdownlist2').value;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "x += document.getElementById('eisearchvalue4').value;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eisearchvalue1').value = x;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "eibardiv2heightadj();" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "function eisetsearchvalfromadv2f(){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if (document.getElementById('eisearchvalue2') != null) {" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "x = '" & Chr(34) & "'" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "origString = document.getElementById('eisearchvalue2').value;  " & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "newString = origString.replace(/" & Chr(34) & "/g,'');" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "x += newString;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "x += '" & Chr(34) & "';" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eisearchvalue1').value = x;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "eibardiv2heightadj();" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "function eiclearadvsearchf(){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eisearchvalue1').value = '' ;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eisearchvalue2').value = '' ;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eisearchdropdownlist1').value = '' ;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eisearchvalue3').value = '' ;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eisearchdropdownlist2').value = '' ;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eisearchvalue4').value = '' ;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eisearchcheckbox1').checked = false ;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & vbNewLine
        ' First mirrors eisearchvalue1 into eisearchvalue2. Neither regex has the g flag, so each
        ' replace drops only the first double quote it finds, two in total. Example: "red car"
        ' becomes red car, while a"b"c"d becomes abc"d. The panel part runs only when eibardiv2
        ' exists.
        eiwritefilecontents = eiwritefilecontents & "function eibardiv2heightadj(){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if (document.getElementById('eisearchvalue1') != null) {" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "x = document.getElementById('eisearchvalue1').value.replace(/" & Chr(34) & "/,'');" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eisearchvalue2').value = x.replace(/" & Chr(34) & "/,'');" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if (document.getElementById('eibardiv2') != null) {" & vbNewLine
        ' eibardiv3 and eibardiv4 are read without their own null tests, so both must exist
        ' whenever eibardiv2 does.
        eiwritefilecontents = eiwritefilecontents & "if(document.getElementById('eibardiv3').style.display != 'none'){" & vbNewLine
        ' toggleSlide on a showing panel starts a slide up, so these conditional calls only close
        ' the other panels. The final toggle opens eibardiv2 if it is hidden and closes it if it
        ' is showing.
        eiwritefilecontents = eiwritefilecontents & "toggleSlide('eibardiv3');" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if(document.getElementById('eibardiv4').style.display != 'none'){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "toggleSlide('eibardiv4');" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "toggleSlide('eibardiv2');" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & vbNewLine
        ' Same step for eibardiv3: eibardiv2 and eibardiv4 slide shut if showing, then eibardiv3
        ' toggles. It leaves the search boxes alone. It is guarded only on eibardiv2, so eibardiv3
        ' and eibardiv4 must exist alongside it.
        eiwritefilecontents = eiwritefilecontents & "function eibardiv3heightadj(){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if (document.getElementById('eibardiv2') != null) {" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if(document.getElementById('eibardiv2').style.display != 'none'){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "toggleSlide('eibardiv2');" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if(document.getElementById('eibardiv4').style.display != 'none'){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "toggleSlide('eibardiv4');" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "toggleSlide('eibardiv3');" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & vbNewLine
        ' Guarded on eibardiv4 itself. It closes eibardiv3 and then eibardiv2 if they are showing,
        ' then toggles eibardiv4. As above, the other two panels must exist whenever eibardiv4
        ' does.
        eiwritefilecontents = eiwritefilecontents & "function eibardiv4heightadj(){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if (document.getElementById('eibardiv4') != null) {" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if(document.getElementById('eibardiv3').style.display != 'none'){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "toggleSlide('eibardiv3');" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if(document.getElementById('eibardiv2').style.display != 'none'){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "toggleSlide('eibardiv2');" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "toggleSlide('eibardiv4');" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & vbNewLine
        ' Variant for the f bar. It reads eisearchvalue1f but still writes into eisearchvalue2,
        ' with the same two single-quote removals. It then closes eibardiv3f if showing and
        ' toggles eibardiv2f. eibardiv3f is read before any test, so it must exist; eibardiv2f is
        ' tested only just before its own toggle.
        eiwritefilecontents = eiwritefilecontents & "function eibardiv2heightadjf(){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if (document.getElementById('eisearchvalue1f') != null) {" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "x = document.getElementById('eisearchvalue1f').value.replace(/" & Chr(34) & "/,'');" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eisearchvalue2').value = x.replace(/" & Chr(34) & "/,'');" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if(document.getElementById('eibardiv3f').style.display != 'none'){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "toggleSlide('eibardiv3f');" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if (document.getElementById('eibardiv2f') != null) {" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "toggleSlide('eibardiv2f');" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & vbNewLine
        ' Two-panel counterpart for the f bar: eibardiv2f slides shut if showing and eibardiv3f
        ' toggles. eibardiv2f is read without a test, so it must exist when this runs.
        eiwritefilecontents = eiwritefilecontents & "function eibardiv3heightadjf(){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if(document.getElementById('eibardiv2f').style.display != 'none'){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "toggleSlide('eibardiv2f');" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if (document.getElementById('eibardiv3f') != null) {" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "toggleSlide('eibardiv3f');" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & vbNewLine
        ' Animation timing in milliseconds. slidetick is scheduled every timerlen (5 ms), and a
        ' slide lasts slideAniLen (250 ms), which gives at most about 50 height updates per slide.
        eiwritefilecontents = eiwritefilecontents & "var timerlen = 5;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "var slideAniLen = 250;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & vbNewLine
        ' These arrays are used as maps keyed by element id. Each panel keeps its own timer, start
        ' time, element, target height, moving flag and direction, so several panels can slide at
        ' the same time without sharing state.
        eiwritefilecontents = eiwritefilecontents & "var timerID = new Array();" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "var startTime = new Array();" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "var obj = new Array();" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "var endHeight = new Array();" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "var moving = new Array();" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "var dir = new Array();" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & vbNewLine
        ' The decision reads only the inline style.display. Only 'none' counts as hidden. An
        ' element hidden by a stylesheet rule alone has an empty inline display, so it is treated
        ' as showing and sent to slideup.
        eiwritefilecontents = eiwritefilecontents & "function toggleSlide(objname){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "  if(document.getElementById(objname).style.display == 'none'){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "    // div is hidden, so let's slide down" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "    slidedown(objname);" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "  }else{" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "    // div is not hidden, so slide up" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "    slideup(objname);" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "  }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & vbNewLine
        ' Returns at once while a slide on the same id is still running, and also when the element
        ' is not inline-hidden. Otherwise it records the moving flag and the direction before
        ' starting. The moving flag stops a second click during the 250 ms from starting a
        ' competing interval on the same panel.
        eiwritefilecontents = eiwritefilecontents & "function slidedown(objname){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        if(moving[objname])" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "                return;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        if(document.getElementById(objname).style.display != 'none')" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "                return; // cannot slide down something that is already visible" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        moving[objname] = true;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        dir[objname] = 'down';" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        startslide(objname);" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & vbNewLine
        ' Mirror of slidedown. It refuses an element that is already inline-hidden or already
        ' moving, then records the up direction and starts the same slide machinery.
        eiwritefilecontents = eiwritefilecontents & "function slideup(objname){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        if(moving[objname])" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "                return;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        if(document.getElementById(objname).style.display == 'none')" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "                return; // cannot slide up something that is already hidden" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        moving[objname] = true;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        dir[objname] = 'up';" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        startslide(objname);" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & vbNewLine
        ' The target height is parseInt of the inline style.height, so every sliding element needs
        ' an inline pixel height; height:200px gives 200. A downward slide starts from 1px. The
        ' element is set to display block before the first tick in both directions, so an upward
        ' slide begins fully visible at its current height.
        eiwritefilecontents = eiwritefilecontents & "function startslide(objname){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        obj[objname] = document.getElementById(objname);" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        endHeight[objname] = parseInt(obj[objname].style.height);" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        startTime[objname] = (new Date()).getTime();" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        if(dir[objname] == 'down'){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "                obj[objname].style.height = '1px';" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        obj[objname].style.display = 'block';" & vbNewLine
        ' setInterval is given a code string, which the browser evaluates in global scope.
        ' slidetick must therefore stay a global function, and the id is quoted into the string
        ' with escaped single quotes.
        eiwritefilecontents = eiwritefilecontents & "        timerID[objname] = setInterval('slidetick(\'' + objname + '\');',timerlen);" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "function slidetick(objname){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        var elapsed = (new Date()).getTime() - startTime[objname];" & vbNewLine
        ' Once more than 250 ms have passed, the tick hands over to endSlide instead of computing
        ' a height. The final size comes from endSlide rather than from the formula below.
        eiwritefilecontents = eiwritefilecontents & "        if (elapsed > slideAniLen)" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "                endSlide(objname)" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        else {" & vbNewLine
        ' d is the elapsed fraction of the slide applied to the target height. With endHeight 200
        ' and 100 ms elapsed, d = round(100 / 250 × 200) = 80. A downward slide then shows 80px,
        ' and an upward one shows 200 − 80 = 120px.
        eiwritefilecontents = eiwritefilecontents & "                var d =Math.round(elapsed / slideAniLen * endHeight[objname]);" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "                if(dir[objname] == 'up')" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "                        d = endHeight[objname] - d;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "                obj[objname].style.height = d + 'px';" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "         }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        return;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & vbNewLine
        ' Stops the interval and hides the element only when the slide went up. It then restores
        ' the inline height to the full target, so the next slide down reads the same height from
        ' style.height again.
        eiwritefilecontents = eiwritefilecontents & "function endSlide(objname){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        clearInterval(timerID[objname]);" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        if(dir[objname] == 'up')" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "                obj[objname].style.display = 'none';" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        obj[objname].style.height = endHeight[objname] + 'px';" & vbNewLine
        ' Removing every per-id entry clears the moving flag. This is what allows the next
        ' slidedown or slideup on that id to start.
        eiwritefilecontents = eiwritefilecontents & "        delete(moving[objname]);" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        delete(timerID[objname]);" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        delete(startTime[objname]);" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        delete(endHeight[objname]);" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        delete(obj[objname]);" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        delete(dir[objname]);" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "        return;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        ' File.WriteAllText creates or overwrites eijscript.js next to this page and writes the
        ' text as UTF-8 without a byte order mark.
        File.WriteAllText(Server.MapPath("eijscript.js"), eiwritefilecontents)

        ' When eiheaderautosizetologoheight is "1" and the logo file exists, the header height is
        ' taken from the logo image; otherwise the existing eiheaderheight is kept. This must run
        ' before the resize scripts and the stylesheet, because both embed the resulting numbers.
        If UCase(eiheaderautosizetologoheight) = "1" Then
            If My.Computer.FileSystem.FileExists(Server.MapPath(eilogoname)) Then
                ' Image.FromFile keeps the file open until Dispose, so the image is released right
                ' after its size is read. A file that is not a readable image makes FromFile
                ' throw. For bitmap formats PhysicalDimension is in pixels, so a 60-pixel-tall
                ' logo gives a header height of 60.
                Dim eilogoimage As System.Drawing.Image = System.Drawing.Image.FromFile(Server.MapPath(eilogoname))
                eiheaderheight = eilogoimage.PhysicalDimension.Height.ToString()
                eilogoimage.Dispose()
            End If
        End If
        ' eilogofromtop is added after the optional autosize, so the header also makes room for
        ' the gap above the logo. The same setting becomes the top of #eilogo1 in the stylesheet.
        eiheaderheight = eiheaderheight + eilogofromtop

        Dim eitemph As Integer
        ' eitemph is where the content area starts: the header height plus 20 when the top menu
        ' tabs are on, otherwise plus 16. Example: a header of 60 gives 80 with tabs and 76
        ' without. It becomes the top of #eiiframesf2wrap and is subtracted in eijscriptie6.js, so
        ' the CSS and the script agree on this offset.
        If UCase(eitopmenutabson) = "1" Then
            eitemph = eiheaderheight + 20
        Else
            eitemph = eiheaderheight + 16
        End If

        ' eijscriptie6.js sizes eiiframesf2 to the parent document body's clientHeight minus
        ' eitemph. The same body runs as heightadj on resize and as heightadj2 on load. Assigning
        ' window.onload and window.onresize replaces any handler set earlier through those
        ' properties.
        eiwritefilecontents = "window.onresize=heightadj;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "function heightadj(){" & vbNewLine
        ' For a page that is not inside a frame, parent is the window itself. The height used is
        ' therefore the framing page's when framed and the page's own otherwise.
        eiwritefilecontents = eiwritefilecontents & "newelementid2h=Math.round(parseFloat(parent.document.body['clientHeight'])); " & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if (document.getElementById('eiiframesf2') != null) {" & vbNewLine
        ' eitemph is written into the script as a literal number, for example (newelementid2h -
        ' 80). With a 700px client height the frame becomes 620px. Changing a header setting has
        ' no effect in the browser until Build runs again.
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eiiframesf2').style.height=(newelementid2h - " & eitemph & ") + 'px'; " & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "window.onload=heightadj2;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "function heightadj2(){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "newelementid2h=Math.round(parseFloat(parent.document.body['clientHeight'])); " & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if (document.getElementById('eiiframesf2') != null) {" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eiiframesf2').style.height=(newelementid2h - " & eitemph & ") + 'px'; " & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & vbNewLine
        File.WriteAllText(Server.MapPath("eijscriptie6.js"), eiwritefilecontents)

        ' eijscriptie6body.js follows the same pattern for eibodyframe1 but subtracts a fixed
        ' 29px. That matches the 29px height the stylesheet gives #eibardiv1 and #eibarlowerdiv1
        ' and the bottom:29px of #eibodyframediv2, so a change to the bar height means changing
        ' these literals as well.
        eiwritefilecontents = "window.onresize=heightadjbody;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "function heightadjbody(){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "newelementid2h=Math.round(parseFloat(parent.document.body['clientHeight'])); " & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if (document.getElementById('eibodyframe1') != null) {" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eibodyframe1').style.height=(newelementid2h - 29) + 'px'; " & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "window.onload=heightadjbody2;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "function heightadjbody2(){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "newelementid2h=Math.round(parseFloat(parent.document.body['clientHeight'])); " & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if (document.getElementById('eibodyframe1') != null) {" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eibodyframe1').style.height=(newelementid2h - 29) + 'px'; " & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & vbNewLine
        File.WriteAllText(Server.MapPath("eijscriptie6body.js"), eiwritefilecontents)

        ' eijscriptie6side.js sizes the tree view wrapper the same way, again leaving 29px. This
        ' matches the bottom:29px given to #eisidetreeview1div1wrapper.
        eiwritefilecontents = "window.onresize=heightadjside;" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "function heightadjside(){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "newelementid2h=Math.round(parseFloat(parent.document.body['clientHeight'])); " & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if (document.getElementById('eisidetreeview1div1wrapper') != null) {" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eisidetreeview1div1wrapper').style.height=(newelementid2h - 29) + 'px'; " & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "window.onload=heightadjside2;" & vbNewLine
        ' This call runs while the script is loading, before its declaration appears, which works
        ' because JavaScript hoists function declarations. The wrapper is sized at once if it
        ' already exists and sized again on load.
        eiwritefilecontents = eiwritefilecontents & "heightadjside2();" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "function heightadjside2(){" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "newelementid2h=Math.round(parseFloat(parent.document.body['clientHeight'])); " & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "if (document.getElementById('eisidetreeview1div1wrapper') != null) {" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "document.getElementById('eisidetreeview1div1wrapper').style.height=(newelementid2h - 29) + 'px'; " & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & vbNewLine
        File.WriteAllText(Server.MapPath("eijscriptie6side.js"), eiwritefilecontents)

        ' Each orientation setting is compared case-insensitively with Vertical, then overwritten
        ' with a CSS background fragment. Vertical becomes repeat-x top, which tiles along the top
        ' edge; any other value becomes repeat-y left. From here on these four variables hold CSS
        ' rather than the keyword, so each conversion has to happen once per value before the
        ' stylesheet text is built.
        If UCase(eitopmenubackgroundimageorientation) = UCase("Vertical") Then
            eitopmenubackgroundimageorientation = "repeat-x top"
        Else
            eitopmenubackgroundimageorientation = "repeat-y left"
        End If

        If UCase(eiheaderbackgroundimageorientation) = UCase("Vertical") Then
            eiheaderbackgroundimageorientation = "repeat-x top"
        Else
            eiheaderbackgroundimageorientation = "repeat-y left"
        End If

        If UCase(eibodybackgroundimageorientation) = UCase("Vertical") Then
            eibodybackgroundimageorientation = "repeat-x top"
        Else
            eibodybackgroundimageorientation = "repeat-y left"
        End If

        If UCase(eisidebackgroundimageorientation) = UCase("Vertical") Then
            eisidebackgroundimageorientation = "repeat-x top"
        Else
            eisidebackgroundimageorientation = "repeat-y left"
        End If

        ' The main stylesheet starts a fresh buffer, and the empty LAYOUT rule sets no properties.
        ' For each themed area a non-empty image setting produces a Background shorthand with the
        ' colour, the url and a repeat fragment. An empty image setting produces the colour alone.
        eiwritefilecontents = "LAYOUT{}" & vbNewLine
        If eiheaderbackgroundimage <> "" Then
            ' Example: colour #336699, image images/h.png and orientation Vertical give
            ' #eiheaderdiv1{Background:#336699 url(images/h.png) repeat-x top; }.
            eiwritefilecontents = eiwritefilecontents & "#eiheaderdiv1{Background:" & eiheaderbackgroundcolour & " url(" & eiheaderbackgroundimage & ") " & eiheaderbackgroundimageorientation & "; }" & vbNewLine
        Else
            eiwritefilecontents = eiwritefilecontents & "#eiheaderdiv1{Background:" & eiheaderbackgroundcolour & "; }" & vbNewLine
        End If
        ' The page background image is always tiled with repeat-x top whenever it is set,
        ' independent of the four orientation settings converted above.
        If eibackgroundimage <> "" Then
            eiwritefilecontents = eiwritefilecontents & "#eibody1default{Background:" & eibackgroundcolour & " url(" & eibackgroundimage & ") repeat-x top; }" & vbNewLine
        Else
            eiwritefilecontents = eiwritefilecontents & "#eibody1default{Background:" & eibackgroundcolour & "; }" & vbNewLine
        End If

        ' The body background is applied to three ids at once: eiiframesf2, eibodyframediv2 and
        ' eibody2. Only the image branch adds vertical-align:top to the first two.
        If eibodybackgroundimage <> "" Then
            eiwritefilecontents = eiwritefilecontents & "#eiiframesf2{Background:" & eibodybackgroundcolour & " url(" & eibodybackgroundimage & ") " & eibodybackgroundimageorientation & "; vertical-align:top; }" & vbNewLine
            eiwritefilecontents = eiwritefilecontents & "#eibodyframediv2{Background:" & eibodybackgroundcolour & " url(" & eibodybackgroundimage & ") " & eibodybackgroundimageorientation & "; vertical-align:top; }" & vbNewLine
            eiwritefilecontents = eiwritefilecontents & "#eibody2{Background:" & eibodybackgroundcolour & " url(" & eibodybackgroundimage & ") " & eibodybackgroundimageorientation & "; }" & vbNewLine
        Else
            eiwritefilecontents = eiwritefilecontents & "#eiiframesf2{Background:" & eibodybackgroundcolour & "; }" & vbNewLine
            eiwritefilecontents = eiwritefilecontents & "#eibodyframediv2{Background:" & eibodybackgroundcolour & "; }" & vbNewLine
            eiwritefilecontents = eiwritefilecontents & "#eibody2{Background:" & eibodybackgroundcolour & "; }" & vbNewLine
        End If
        ' The side background and its converted orientation go to the three side containers,
        ' including the scrolling tree view wrapper.
        If eisidebackgroundimage <> "" Then
            eiwritefilecontents = eiwritefilecontents & "#eiside1default{Background:" & eisidebackgroundcolour & " url(" & eisidebackgroundimage & ") " & eisidebackgroundimageorientation & ";}" & vbNewLine
            eiwritefilecontents = eiwritefilecontents & "#eisidediv1{Background:" & eisidebackgroundcolour & " url(" & eisidebackgroundimage & ") " & eisidebackgroundimageorientation & "; }" & vbNewLine
            eiwritefilecontents = eiwritefilecontents & "#eisidetreeview1div1wrapper{Background:" & eisidebackgroundcolour & " url(" & eisidebackgroundimage & ") " & eisidebackgroundimageorientation & ";}" & vbNewLine
        Else
            eiwritefilecontents = eiwritefilecontents & "#eiside1default{Background:" & eisidebackgroundcolour & "; }" & vbNewLine
            eiwritefilecontents = eiwritefilecontents & "#eisidediv1{Background:" & eisidebackgroundcolour & "; }" & vbNewLine
            eiwritefilecontents = eiwritefilecontents & "#eisidetreeview1div1wrapper{Background:" & eisidebackgroundcolour & "; }" & vbNewLine
        End If

        ' The file list header and footer share one colour and image, always tiled with repeat-x
        ' top. Their heights are set further down from eibg3imageheight.
        If eifilelistheaderbackgroundimage <> "" Then
            eiwritefilecontents = eiwritefilecontents & ".eibodyfilelist1header{Background:" & eifilelistheaderbackgroundcolour & " url(" & eifilelistheaderbackgroundimage & ") repeat-x top; }" & vbNewLine
            eiwritefilecontents = eiwritefilecontents & ".eibodyfilelist1footer{Background:" & eifilelistheaderbackgroundcolour & " url(" & eifilelistheaderbackgroundimage & ") repeat-x top; }" & vbNewLine
        Else
            eiwritefilecontents = eiwritefilecontents & ".eibodyfilelist1header{Background:" & eifilelistheaderbackgroundcolour & "; }" & vbNewLine
            eiwritefilecontents = eiwritefilecontents & ".eibodyfilelist1footer{Background:" & eifilelistheaderbackgroundcolour & "; }" & vbNewLine
        End If
        If eibackgroundimage <> "" Then
            eiwritefilecontents = eiwritefilecontents & "#eibody1default{Background:" & eibackgroundcolour & " url(" & eibackgroundimage & ") repeat-x top; }" & vbNewLine
        Else
            eiwritefilecontents = eiwritefilecontents & "#eibody1default{Background:" & eibackgroundcolour & "; }" & vbNewLine
        End If
        ' Both the single-level and the multi-level menu containers get the same top menu colour
        ' and image, so switching menu styles keeps the look.
        If eitopmenubackgroundimage <> "" Then
            eiwritefilecontents = eiwritefilecontents & "#eisinglelevelmenudiv1{Background:" & eitopmenubackgroundcolour & " url(" & eitopmenubackgroundimage & ") " & eitopmenubackgroundimageorientation & "; }" & vbNewLine
            eiwritefilecontents = eiwritefilecontents & "#eimultilevelmenudiv1{Background:" & eitopmenubackgroundcolour & " url(" & eitopmenubackgroundimage & ") " & eitopmenubackgroundimageorientation & "; }" & vbNewLine
        Else
            eiwritefilecontents = eiwritefilecontents & "#eisinglelevelmenudiv1{Background:" & eitopmenubackgroundcolour & "; }" & vbNewLine
            eiwritefilecontents = eiwritefilecontents & "#eimultilevelmenudiv1{Background:" & eitopmenubackgroundcolour & "; }" & vbNewLine
        End If
        ' The default font, size, decoration, colour and weight go to the listed element names.
        ' The button classes reuse the font settings but fix the weight to normal and set widths
        ' of 200, 100, 150, 70 and 300px.
        eiwritefilecontents = eiwritefilecontents & "a, div, label, textbox, dropdownlist, span, td{font-family:" & eidefaultfont & "; font-size:" & eidefaultfontsize & "; text-decoration:" & eidefaultfontdecoration & "; color:" & eidefaultfontcolour & "; font-weight:" & eidefaultfontweight & "; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & ".stdbutton{width:200px; font-family:" & eidefaultfont & "; font-size:" & eidefaultfontsize & "; text-decoration:" & eidefaultfontdecoration & "; color:" & eidefaultfontcolour & "; font-weight:normal;  }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & ".midbutton{width:100px; font-family:" & eidefaultfont & "; font-size:" & eidefaultfontsize & "; text-decoration:" & eidefaultfontdecoration & "; color:" & eidefaultfontcolour & "; font-weight:normal;  }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & ".midbutton2{width:150px; font-family:" & eidefaultfont & "; font-size:" & eidefaultfontsize & "; text-decoration:" & eidefaultfontdecoration & "; color:" & eidefaultfontcolour & "; font-weight:normal;  }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & ".narrowbutton{width:70px; font-family:" & eidefaultfont & "; font-size:" & eidefaultfontsize & "; text-decoration:" & eidefaultfontdecoration & "; color:" & eidefaultfontcolour & "; font-weight:normal;  }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & ".widebutton{width:300px; font-family:" & eidefaultfont & "; font-size:" & eidefaultfontsize & "; text-decoration:" & eidefaultfontdecoration & "; color:" & eidefaultfontcolour & "; font-weight:normal;  }" & vbNewLine
        ' The dropdown class always suppresses text decoration and has a fixed 70px width,
        ' whatever the default decoration setting is.
        eiwritefilecontents = eiwritefilecontents & ".stddropdownlist{font-family:" & eidefaultfont & "; font-size:" & eidefaultfontsize & "; text-decoration:none; color:" & eidefaultfontcolour & "; font-weight:" & eidefaultfontweight & "; width: 70px;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & ".stdtextbox{font-family:" & eidefaultfont & "; font-size:" & eidefaultfontsize & "; text-decoration:" & eidefaultfontdecoration & "; color:" & eidefaultfontcolour & "; font-weight:" & eidefaultfontweight & "; }" & vbNewLine
        ' Some rules use fixed colours and images under images/ instead of settings. Changing
        ' those looks means editing the literals here.
        eiwritefilecontents = eiwritefilecontents & "#eidefaulthtmlaspx{Background:#2680ba url(images/bg0.png) repeat-x top;  }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultslistdiv1 a:link{font-size:8pt; font-weight:normal; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultslistdiv1 {margin:10px 0 10px 0}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultslistdiv2 {font-size:10pt; text-decoration:none; color:black; font-weight:normal; margin:10px 0 10px 0 }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultslistdiv2 a{font-size:10pt; text-decoration:none; color:black; font-weight:normal; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultslistdiv2 a:active{font-size:12pt; text-decoration:underline; color:#88287C; font-weight:normal; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultslistdiv2 a:hover{font-size:12pt; text-decoration:underline; color:black; font-weight:normal; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultslistdiv2 a:link{font-size:12pt; text-decoration:underline; color:#2200BB; font-weight:normal; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultslistdiv2 a:visited{font-size:12pt; text-decoration:underline; color:#88287C; font-weight:normal; }" & vbNewLine
        ' The no-content foreground colour is shared by the help text, the site help text and the
        ' build div. The matching background colour appears in the error and help rules below.
        eiwritefilecontents = eiwritefilecontents & "#eihelptext{color:" & einocontentpageforecolour & "; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eihelptextsite1{color:" & einocontentpageforecolour & "; font-size:smaller}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibuilddiv1{color:" & einocontentpageforecolour & "; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#tble{color:#0175B9; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#tbletd{color:#0175B9; }" & vbNewLine
        ' Menu link colours: normal and visited links use eitopmenuforecolour, while hover and
        ' active use eitopmenuhoverforecolour. The links in the selected tab use
        ' eitopmenutabsforecolour. That selector chains two ids, so it outranks the one-id li a
        ' rules even when a link is hovered.
        eiwritefilecontents = eiwritefilecontents & "#eisinglelevelmenudiv1 li a{text-decoration:none; color:" & eitopmenuforecolour & "; font-weight:bold; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisinglelevelmenudiv1 li a:link{text-decoration:none; font-weight:bold;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisinglelevelmenudiv1 li a:visited{text-decoration:none; color:" & eitopmenuforecolour & "; font-weight:bold; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisinglelevelmenudiv1 li a:hover{text-decoration:none; color:" & eitopmenuhoverforecolour & "; font-weight:bold;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisinglelevelmenudiv1 li a:active{text-decoration:none; color:" & eitopmenuhoverforecolour & "; font-weight:bold;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisinglelevelmenudiv1 #eisinglelevelmenutabnoactive{color:" & eitopmenuhoverforecolour & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisinglelevelmenudiv1 #eisinglelevelmenutabnoactive a{text-decoration:none; color:" & eitopmenutabsforecolour & "; font-weight:bold; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & ".eimultilevelmenu1a{border-bottom:solid 2px gray; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & ".eimultilevelmenu1b{border-left:solid 1px gray; border-right:solid 1px gray; border-top:solid 2px gray; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & ".eimultilevelmenu1x{border-bottom:solid 0px gray; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eilowerside1{Background:transparent; border-left-color:" & eimainbordercolour & "; border: solid 0px transparent}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibarlowerdiv1{Background:#D4D0C8 url(images/bar.bmp) repeat-x top; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eiside1default{color:" & eisidewhereamiforecolour & "; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eilowerbody1{border-left-color:" & eimainbordercolour & "; border: solid 0px transparent}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyframe1{border-left-color:" & eimainbordercolour & "; border: solid 0px transparent}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eiiframesf2{border-left-color:" & eimainbordercolour & "; border: solid 0px transparent}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eihelpdiv1 a:link{padding:3px 8px 3px 0px; text-decoration:underline; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eihelpdiv1 a:visited{padding:3px 8px 3px 0px; text-decoration:underline; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibardiv1{Background:#D4D0C8 url(images/bar.bmp) repeat-x top; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eiredirectdiv1 a:link{text-decoration:underline; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eiredirectdiv1 a:visited{text-decoration:underline; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eiredirecttext{position:absolute; left:60px; top:20px; }" & vbNewLine
        ' The error page div and label take the no-content background colour, and the label also
        ' takes the foreground colour.
        eiwritefilecontents = eiwritefilecontents & "#eierrordiv1{background:" & einocontentpagebackcolour & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eierrorlabel1{background:" & einocontentpagebackcolour & "; color:" & einocontentpageforecolour & "; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchdropdown1{position:absolute; left:430px; top:43px; width:50px;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchdropdownlabel1{position:absolute; left:304px; top:47px; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchcheckbox1text{position:absolute; left:144px; width:135px; top:47px;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchcheckbox1{position:absolute; left:279px; top:43px; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchbutton2{position:absolute; left:490px; top:19px; width:80px; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchbutton3{position:absolute; left:490px; width:80px; top:44px; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchbuttonclear{position:absolute; left:20px; top:44px; width:80px; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchheading1{position:absolute; left:20px; top:4px; }" & vbNewLine
        ' The advanced search row at top 20px is laid out in absolute pixels. value2 sits at left
        ' 20, dropdown1 at 133, value3 at 195, dropdown2 at 308 and value4 at 370; each box is
        ' 105px and each dropdown 60px wide. Widening or moving one control means shifting every
        ' control to its right, and the buttons at left 490.
        eiwritefilecontents = eiwritefilecontents & "#eisearchvalue2{position:absolute; left:20px; top:20px; width:105px;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchdropdownlist1{position:absolute; left:133px; width:60px; top:20px; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchvalue3{position:absolute; left:195px; top:20px; width:105px;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchdropdownlist2{position:absolute; left:308px; width:60px; top:20px; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchvalue4{position:absolute; left:370px; top:20px; width:105px;}" & vbNewLine
        ' The f-suffixed bar controls use relative positioning, so they flow within #eibardiv1f
        ' instead of being pinned to fixed coordinates.
        eiwritefilecontents = eiwritefilecontents & "#eiadminoptionsbarbutton1f{position:relative; left:100px; top:0px; height:18px; width:90px; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eionlineguidesbarbutton1f{position:relative; left:100px; top:0px; height:18px; width:80px; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibardiv1f{position:relative; left:0px; width:100%; height:29px;  }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchformbody1{position:relative; background:white; margin: 15px auto 0 auto ; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchvalue1f{position:relative; left:45px; top:2px; height:14px; width:120px;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchbutton1f{position:relative; left:45px; top:0px; height:18px; width:50px; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchbutton1advf{position:relative; left:45px; top:0px; height:18px; width:110px;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchbutton1catsf{position:relative; left:45px; top:0px; height:18px; width:80px;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultsdiv1{background:white; vertical-align:middle; position:relative; top:10px; left:25px; width:80%;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultsdiv2{background:white; vertical-align:middle; position:relative; top:10px; left:25px; width:80%;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultsdiv1label1{position:relative; top:0px; left:20px;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultsdiv1label2{position:relative; top:0px; left:20px;}" & vbNewLine
        ' The search results list controls are placed in absolute pixels in two rows, at top −1 to
        ' −5px and at top 23 to 25px. Labels and dropdowns are paired by their left offsets.
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultslistbutton1{position:absolute; width:105px; top:-5px; left:615px}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultslistdropdownlabel1{position:absolute; top:-1px; left:437px; width:90px}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultslistdropdownlabel2{position:absolute; top:-1px; left:234px; width:100px}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultslistdropdownlabel3{position:absolute; top:-1px; left:234px; width:100px}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultslistdropdownlabel4{position:absolute; top:25px; left:590px; width:95px}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultslistdropdownlabel5{position:absolute; top:25px; left:280px; width:95px}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultslistdropdownlabel6{position:absolute; top:25px; left:480px; width:95px}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultslistdropdown1{position:absolute;top:-3px; left:529px; width:45px}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultslistdropdown2{position:absolute;top:-3px; left:330px; width:85px}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultslistdropdown3{position:absolute;top:-3px; left:330px; width:90px}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultslistdropdown4{position:absolute;top:23px; left:690px; width:55px}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultslistdropdown5{position:absolute;top:23px; left:330px; width:90px}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultslistdropdown6{position:absolute;top:23px; left:529px; width:45px}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultspageNumsLinkspan{position:relative; top:0px; left:0px}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchresultspageNumsLinkspan2{position:relative; top:0px; left:0px}" & vbNewLine
        ' A standard value is given first and a Gecko-only -moz- value in a later rule. A browser
        ' that does not know -moz-center drops that declaration and keeps center, while Gecko
        ' takes the later one; the other thumbnail, frame, progress and error rules repeat this
        ' pattern. Within this rule the later margin, 20px top and left, is the one that applies.
        eiwritefilecontents = eiwritefilecontents & ".eithumbsdiv{margin:5px 5px 5px 5px; text-align:center; vertical-align:middle; border:solid 1px #D4cfC8; float:left; margin:20px 0 0 20px }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & ".eithumbsdiv{text-align:-moz-center; }" & vbNewLine
        ' The hover rule changes only the border colour. It keeps the 1px width and the same
        ' margin, so thumbnails do not shift when the pointer moves over them.
        eiwritefilecontents = eiwritefilecontents & ".eithumbsdiv:hover{border:1px solid #0067a4; margin:20px 0 0 20px }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & ".eithumbsdivx{position:static; text-align:center;  vertical-align:middle; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & ".eithumbsdivx{text-align:-moz-center; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & ".eithumbstd{text-align:center; vertical-align:middle; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & ".eithumbstd{text-align:-moz-center; vertical-align:-moz-middle; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & ".eithumbsimg{text-align:center; display:inline; border:1px solid #ffffff; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & ".eithumbsimg{text-align:-moz-center; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eidataframediv1x{text-align:center; vertical-align:middle; position:static; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eidataframediv1x{text-align:-moz-center; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eidatalistresultslistdiv2{position:static; margin:0 auto 0 auto; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eidatalistresultslistdiv2 td{padding:2px 3px 2px 3px; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eidatalistresultslist1 {background:white; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eidatalistresultslistbutton1{width:85px; }" & vbNewLine
        ' The progress overlay covers the whole window with position fixed. div2 is a white layer
        ' at 20% opacity, set through filter, opacity and the vendor properties, and div1 is
        ' placed at 40% from the top and 45% from the left.
        eiwritefilecontents = eiwritefilecontents & "#eibuildupdateprogress1{text-align:center; vertical-align:middle; position:fixed ; top:0%; left:0%; height:100%; width:100%;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibuildupdateprogress1{text-align:-moz-center; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibuildupdateprogressdiv1{position:absolute; top:40%; left:45%;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibuildupdateprogressdiv2{position:absolute; width:100%;  height:100%;  top:0%; left:0%; overflow:hidden; background-color:#ffffff; border:0px solid black; filter:alpha(opacity=20); opacity:0.20; -moz-opacity:0.20; -khtml-opacity:0.20;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibuildupdatepanel1{position:relative;  left:50px; width:700px; text-align: left; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibuildupdatepanel2{position:relative;  left:50px; width:700px; text-align: left; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibuildupdatepanel3{position:relative;  left:50px; width:700px; text-align: left; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibuildupdatepanel5{position:relative;  left:50px; width:700px; text-align: left; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & ".spacerdiv50{position:relative; height:50px; width:99%}" & vbNewLine
        ' The file list header and footer are 4px shorter than the eibg3 gradient. The subtraction
        ' binds tighter than &, so an eibg3imageheight of 24 is written as 20px.
        eiwritefilecontents = eiwritefilecontents & ".eibodyfilelist1header{height:" & eibg3imageheight - 4 & "px; color:" & eifilelistheadercolour & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & ".eibodyfilelist1footer{height:" & eibg3imageheight - 4 & "px; color:" & eifilelistheadercolour & "}" & vbNewLine
        ' eimenufromleft shifts both the single-level list and the multi-level menu by the same
        ' pixel amount.
        eiwritefilecontents = eiwritefilecontents & "#eisinglelevelmenudiv1 ul{margin:2px 0 0 0; position:relative; left:" & eimenufromleft & "px; list-style:none; }" & vbNewLine
        ' Each tab is built from two images. The li shows left.gif at its left edge behind a 9px
        ' left padding, and the link inside shows right.gif at its right edge behind an 8px right
        ' padding. The hover and active rules give background only an image; because background is
        ' a shorthand, the tab colour is dropped in those states.
        eiwritefilecontents = eiwritefilecontents & "#eisinglelevelmenudiv1 li{padding:0 0 0 9px; background:url('images/left.gif') no-repeat left top; float:left; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisinglelevelmenudiv1 li a{padding:3px 8px 3px 0px; text-decoration:none; background:" & eitopmenubackcolour & " url('images/right.gif') no-repeat right top; float:left; display:block; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisinglelevelmenudiv1 li a:link{padding:3px 8px 3px 0px; text-decoration:none; background:" & eitopmenubackcolour & " url('images/right.gif') no-repeat right top; float:left; display:block; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisinglelevelmenudiv1 li a:visited{padding:3px 8px 3px 0px; text-decoration:none; background:" & eitopmenubackcolour & " url('images/right.gif') no-repeat right top; float:left; display:block; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisinglelevelmenudiv1 li a:hover{padding:3px 8px 3px 0px; text-decoration:none; background:url('images/right.gif') no-repeat right top; float:left; display:block; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisinglelevelmenudiv1 li a:active{padding:3px 8px 3px 0px; text-decoration:none; background:url('images/right.gif') no-repeat right top; float:left; display:block; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisinglelevelmenudiv1 #eisinglelevelmenutabnoactive{background:url('images/left_on_ee.gif') no-repeat left top; float:left;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisinglelevelmenudiv1 #eisinglelevelmenutabnoactive a{padding-bottom:3px; background:url('images/right_on_ee.gif') no-repeat right top; float:left; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisidemenunobuttondiv1{width:165px; position:static; float:left; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eimultilevelmenu1{position:relative; left:" & eimenufromleft & "px; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisupportdiv2{position:absolute; left:25px; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#tble{text-align:center; vertical-align:middle; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#tble{text-align:-moz-center; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#tbletd{padding:5px 5px 5px 5px; border:Ridge 2px #ffffff; }" & vbNewLine
        ' The header text and the logo are placed from their settings. The logo rule makes it
        ' absolutely positioned, while the header text rule sets only the offsets.
        eiwritefilecontents = eiwritefilecontents & "#eiheadertext{left:" & eiheadertextfromleft & "px; top:" & eiheadertextfromtop & "px; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eilogo1{position:absolute; left:" & eilogofromleft & "px; top:" & eilogofromtop & "px; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eihelpdiv1{text-align:center; position:absolute; left:0px; top:0px; background:" & einocontentpagebackcolour & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eihelpdiv1{text-align:-moz-center; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eihelptext{position:absolute; left:15px; top:3px; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eihelpbuttoninput1{width:250px; }" & vbNewLine
        ' The bar controls are anchored by right offsets, so they stay near the right edge at any
        ' window width. The search box at right 473, 120px wide, sits to the left of the search
        ' button at right 422.
        eiwritefilecontents = eiwritefilecontents & "#eitimedate1{position:absolute; top:9px; left:35px; white-space:nowrap}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eitimedate2{position:absolute; top:9px; left:35px; white-space:nowrap}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibefolders{position:absolute; top:7px; right:5px; text-align:-moz-bottom; vertical-align:-moz-bottom; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eitrial1{position:absolute; top:9px; left:50px; white-space:nowrap}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisupportinfo1{position:absolute; top:9px; right:35px; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eionlineguidesbarbutton1{position:absolute; right:110px; top:6px; height:18px; width:80px; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eiareaoptionsbarbutton1{position:absolute; right:190px; top:6px; height:18px; width:85px; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchbutton1adv{position:absolute; right:320px; top:6px; height:18px; width:80px;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchbutton1cats{position:absolute; right:361px; top:6px; height:18px; width:80px; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchbutton1{position:absolute; right:422px; top:6px; height:18px; width:50px; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisearchvalue1{position:absolute; right:473px; top:5px; height:14px; width:120px;}" & vbNewLine
        ' Margins and padding are zeroed on the page-level elements and on iframes and images, so
        ' the percentage and pixel layouts below line up with the window edges.
        eiwritefilecontents = eiwritefilecontents & "html{margin:0 0 0 0; padding:0 0 0 0;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "body{margin:0 0 0 0; padding:0 0 0 0;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "form{margin:0 0 0 0; padding:0 0 0 0;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "iframe{margin:0 0 0 0; padding:0 0 0 0;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "img{margin:0 0 0 0; padding:0 0 0 0;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eidefaulthtml1{position:absolute; width:100%; height:100%; overflow:hidden}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyerrorhtml1{position:absolute; width:100%; height:100%}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eidefaultbody1{position:absolute; width:100%; height:100%}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eidefaultform1{position:absolute; width:100%; height:100%}" & vbNewLine
        ' The header and both menus share eiheaderheight: the header is that tall and both menus
        ' start at that top. #eiiframesf2wrap starts at eitemph, which leaves 20 or 16px for the
        ' menu strip.
        eiwritefilecontents = eiwritefilecontents & "#eimultilevelmenudiv1{top:" & eiheaderheight & "px ; width:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisinglelevelmenudiv1{top:" & eiheaderheight & "px ; width:100%; float:left; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eiiframesf2wrap{position:absolute; width:100%; bottom:0px; left:0px; right:0px; top:" & eitemph & "px}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eiheaderdiv1{width:100%; top:0px; left:0px; right:0px; height:" & eiheaderheight & "px}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eiiframesf2{position:absolute; width:100%; height:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eilowerhtml1{position:absolute; width:100%; height:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eilowerbody1{position:absolute; width:100%; height:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eilowerdiv1{position:absolute; width:100%; height:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eilowersideframe1{position:absolute; height:100%;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eilowerbodyframe1{position:absolute; height:100%;}" & vbNewLine
        ' The bottom bar is 29px tall and pinned to the bottom. #eibodyframediv2 and the tree view
        ' wrapper stop 29px above the bottom so they end where the bar begins.
        eiwritefilecontents = eiwritefilecontents & "#eibardiv1{position:absolute; left:0px; bottom:0px; right:0px; height:29px;  width:100%}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyframediv1{position:absolute; width:100%; height:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyframenbardiv{position:absolute; bottom:0px; left:0px; right:0px; top:0px; width:100%;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyframenbardivwrap{position:absolute; bottom:0px; left:0px; right:0px; top:0px; width:100%;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyframediv2{position:absolute; bottom:29px; left:0px; right:0px; top:0px; width:100%;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyframe1{position:absolute; width:100%; height:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisidediv1{position:absolute; bottom:0px; left:0px; right:0px; top:0px; width:100%; overflow:hidden}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibarlowerdiv1{position:absolute; left:0px; bottom:0px; right:0px; height:29px; width:100%}" & vbNewLine
        ' The tree view wrapper scrolls with overflow auto, while its side container hides
        ' overflow, so only the tree scrolls.
        eiwritefilecontents = eiwritefilecontents & "#eisidetreeview1div1wrapper{position:absolute; bottom:29px; left:0px; right:0px; top:0px; width:100%; overflow:auto}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisidelabeldiv1{border-bottom: solid 1px silver}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisidetreeview1{padding:1px 2px 1px 2px; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eihelpdiv1{position:absolute; width:100%; height:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyframediv1{text-align:center; vertical-align:middle;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyframediv1{text-align:-moz-center; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyframediv1x{text-align:center; vertical-align:middle;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyframediv1x{text-align:-moz-center; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyfilelist1{margin:0 auto 0 auto;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyfilelist1 td{padding:2px 5px 1px 5px; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyframe1x{width:100%; height:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyframe1body{position:absolute; width:100%; height:100%}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyframediv2body{width:100%; height:100%}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyzhtml1{position:absolute; width:100%; height:100%; overflow:hidden}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eierrorhtml1{position:fixed; height:100%; width:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eierrorbody1{position:fixed; width:100%; height:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eierrorform1{position:fixed; width:100%; height:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eierrordiv1{position:absolute; width:100%; height:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eierrordiv1{text-align:center; vertical-align:middle; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eierrordiv1{text-align:-moz-center; }" & vbNewLine
        ' The finished main stylesheet is written as eistyle.css next to this page, replacing the
        ' previous one.
        File.WriteAllText(Server.MapPath("eistyle.css"), eiwritefilecontents)

        ' A second, shorter stylesheet, eistyleie6.css, covers the same ids. Its only setting is
        ' the no-content background colour. It places the iframe wrapper relatively at top 0
        ' instead of at eitemph, while eijscriptie6.js sets #eiiframesf2's height, and it fixes
        ' the side and error pages with position:fixed.
        eiwritefilecontents = "#eiiframesf2wrap{position:relative; bottom:0px; left:0px; right:0px; width:100%; top:0px}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eiiframesf2{position:relative; width:100%; height:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyframediv2{position:fixed; width:100%; height:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eierrorhtml1{position:fixed; height:100%; width:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eierrorbody1{position:fixed; width:100%; height:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eierrorform1{position:fixed; width:100%; height:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eierrordiv1{position:absolute; width:100%; height:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eierrordiv1{text-align:center; vertical-align:middle; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eierrordiv1{text-align:-moz-center; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisidehtml1{position:fixed; height:100%; width:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisidebody1{position:fixed; width:100%; height:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisideform1{position:fixed; width:100%; height:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisidediv1{position:absolute; width:100%; height:100%; overflow:hidden}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eisidetreeview1div1wrapper{position:absolute; width:100%; height:100%; overflow:auto}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eihelpdiv1{text-align:center; position:absolute; width:100%; height:100%; background:" & einocontentpagebackcolour & "}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyhtml1{position:absolute; height:100%}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodybody1{position:absolute; width:100%; height:100%}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyerrorbody1{position:absolute; width:100%; height:100%}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyerrorhtml1{position:absolute; width:100%; height:100%}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyframe1{position:absolute; width:100%; height:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyframediv2{position:absolute; bottom:29px; left:0px; right:0px; top:0px; width:100%;}" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyxdiv1{position:absolute; width:100%; height:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyxhtml1{position:absolute; width:100%; height:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyxbody1{position:absolute; width:100%; height:100%; }" & vbNewLine
        eiwritefilecontents = eiwritefilecontents & "#eibodyxform1{position:absolute; width:100%; height:100%; }" & vbNewLine
        File.WriteAllText(Server.MapPath("eistyleie6.css"), eiwritefilecontents)

        ' The old gradient images are removed from the page folder first. File.Delete does not
        ' throw when a file is missing, so a first build without images still runs. It does throw
        ' if the folder part of a name does not exist or if a file is locked.
        File.Delete(eiasffolder & "\" & eibg0imagename)
        File.Delete(eiasffolder & "\" & eibg1imagename)
        File.Delete(eiasffolder & "\" & eibg2imagename)
        File.Delete(eiasffolder & "\" & eibg3imagename)
        File.Delete(eiasffolder & "\" & eibg4imagename)
        File.Delete(eiasffolder & "\" & eibg5imagename)
        File.Delete(eiasffolder & "\" & eibg6imagename)

        ' Removes images\bgtopmulti.png under the page folder in the same way.
        File.Delete(eiasffolder & "\images\bgtopmulti.png")

        ' Every gradient starts at (0,0) and ends at (0,height) of its own image, so the brush
        ' runs straight down. Row 0 gets colour1 and the bottom row is close to colour2. Each
        ' image is a one-pixel-wide strip that can be tiled to any width.
        Dim pPointStart As New System.Drawing.Point(0, 0)
        Dim pPointEnd As System.Drawing.Point
        Dim imageBackg0 As Bitmap
        Dim g0 As Graphics
        Dim pPointcolor0_1 As System.Drawing.Color
        Dim pPointcolor0_2 As System.Drawing.Color
        Dim bGradient0 As System.Drawing.Drawing2D.LinearGradientBrush
        ' Example: an eibg0imageheight of 30 gives a 1×30 bitmap with the gradient spread over 30
        ' rows. A height of zero or less makes the Bitmap constructor throw.
        pPointEnd = New System.Drawing.Point(0, eibg0imageheight)
        imageBackg0 = New Bitmap(1, eibg0imageheight)
        g0 = Graphics.FromImage(imageBackg0)
        ' ColorTranslator.FromHtml accepts #RRGGBB values and named colours. Text it cannot parse
        ' throws, which stops Build before this image is saved.
        pPointcolor0_1 = ColorTranslator.FromHtml(eibg0colour1)
        pPointcolor0_2 = ColorTranslator.FromHtml(eibg0colour2)
        bGradient0 = New System.Drawing.Drawing2D.LinearGradientBrush(pPointStart, pPointEnd, pPointcolor0_1, pPointcolor0_2)
        g0.FillRectangle(bGradient0, 0, 0, 1, eibg0imageheight)
        ' The image is saved as PNG with a forward-slash separator. On Windows this names the same
        ' file the earlier File.Delete removed with a backslash.
        imageBackg0.Save(eiasffolder & "/" & eibg0imagename, Imaging.ImageFormat.Png)
        ' The bitmap, the graphics object and the brush each hold GDI+ resources, so each is
        ' disposed once its file has been written.
        imageBackg0.Dispose()
        g0.Dispose()
        bGradient0.Dispose()

        ' A 1px pen in the tab colour. It stays alive until the end because both eibg1 drawings
        ' use it.
        Dim eitabcolour0 As Color
        eitabcolour0 = ColorTranslator.FromHtml(eitabcolour)
        Dim bticks0 As Pen
        bticks0 = New Pen(eitabcolour0)

        pPointEnd = New System.Drawing.Point(0, eibg1imageheight)
        Dim pPointcolor1_1 As System.Drawing.Color
        Dim pPointcolor1_2 As System.Drawing.Color
        Dim bGradient1 As System.Drawing.Drawing2D.LinearGradientBrush
        Dim imageBackg1 As Bitmap
        Dim g1 As Graphics
        pPointcolor1_1 = ColorTranslator.FromHtml(eibg1colour1)
        pPointcolor1_2 = ColorTranslator.FromHtml(eibg1colour2)
        bGradient1 = New System.Drawing.Drawing2D.LinearGradientBrush(pPointStart, pPointEnd, pPointcolor1_1, pPointcolor1_2)
        imageBackg1 = New Bitmap(1, eibg1imageheight)
        g1 = Graphics.FromImage(imageBackg1)
        g1.FillRectangle(bGradient1, 0, 0, 1, eibg1imageheight)
        ' The line runs from y = height − 1 to y = height, and the second end lies outside the
        ' bitmap, so only the last row is painted. With an eibg1imageheight of 28 that is row 27,
        ' which gives the strip a tab-coloured bottom edge.
        g1.DrawLine(bticks0, 0, eibg1imageheight - 1, 0, eibg1imageheight)
        imageBackg1.Save(eiasffolder & "/" & eibg1imagename, Imaging.ImageFormat.Png)
        imageBackg1.Dispose()
        ' bGradient1 is not disposed here because the second eibg1 drawing below reuses it.
        g1.Dispose()

        pPointEnd = New System.Drawing.Point(0, eibg2imageheight)
        Dim pPointcolor2_1 As System.Drawing.Color
        Dim pPointcolor2_2 As System.Drawing.Color
        Dim bGradient2 As System.Drawing.Drawing2D.LinearGradientBrush
        Dim imageBackg2 As Bitmap
        Dim g2 As Graphics
        pPointcolor2_1 = ColorTranslator.FromHtml(eibg2colour1)
        pPointcolor2_2 = ColorTranslator.FromHtml(eibg2colour2)
        bGradient2 = New System.Drawing.Drawing2D.LinearGradientBrush(pPointStart, pPointEnd, pPointcolor2_1, pPointcolor2_2)
        imageBackg2 = New Bitmap(1, eibg2imageheight)
        g2 = Graphics.FromImage(imageBackg2)
        g2.FillRectangle(bGradient2, 0, 0, 1, eibg2imageheight)
        imageBackg2.Save(eiasffolder & "/" & eibg2imagename, Imaging.ImageFormat.Png)
        imageBackg2.Dispose()
        g2.Dispose()
        bGradient2.Dispose()


        pPointEnd = New System.Drawing.Point(0, eibg3imageheight)
        Dim pPointcolor3_1 As System.Drawing.Color
        Dim pPointcolor3_2 As System.Drawing.Color
        Dim bGradient3 As System.Drawing.Drawing2D.LinearGradientBrush
        Dim imageBackg3 As Bitmap
        Dim g3 As Graphics
        pPointcolor3_1 = ColorTranslator.FromHtml(eibg3colour1)
        pPointcolor3_2 = ColorTranslator.FromHtml(eibg3colour2)
        bGradient3 = New System.Drawing.Drawing2D.LinearGradientBrush(pPointStart, pPointEnd, pPointcolor3_1, pPointcolor3_2)
        imageBackg3 = New Bitmap(1, eibg3imageheight)
        g3 = Graphics.FromImage(imageBackg3)
        g3.FillRectangle(bGradient3, 0, 0, 1, eibg3imageheight)
        imageBackg3.Save(eiasffolder & "/" & eibg3imagename, Imaging.ImageFormat.Png)
        imageBackg3.Dispose()
        g3.Dispose()
        bGradient3.Dispose()


        pPointEnd = New System.Drawing.Point(0, eibg4imageheight)
        Dim pPointcolor4_1 As System.Drawing.Color
        Dim pPointcolor4_2 As System.Drawing.Color
        Dim bGradient4 As System.Drawing.Drawing2D.LinearGradientBrush
        Dim imageBackg4 As Bitmap
        Dim g4 As Graphics
        pPointcolor4_1 = ColorTranslator.FromHtml(eibg4colour1)
        pPointcolor4_2 = ColorTranslator.FromHtml(eibg4colour2)
        bGradient4 = New System.Drawing.Drawing2D.LinearGradientBrush(pPointStart, pPointEnd, pPointcolor4_1, pPointcolor4_2)
        imageBackg4 = New Bitmap(1, eibg4imageheight)
        g4 = Graphics.FromImage(imageBackg4)
        g4.FillRectangle(bGradient4, 0, 0, 1, eibg4imageheight)
        imageBackg4.Save(eiasffolder & "/" & eibg4imagename, Imaging.ImageFormat.Png)
        imageBackg4.Dispose()
        g4.Dispose()
        bGradient4.Dispose()

        pPointEnd = New System.Drawing.Point(0, eibg5imageheight)
        Dim pPointcolor5_1 As System.Drawing.Color
        Dim pPointcolor5_2 As System.Drawing.Color
        Dim bGradient5 As System.Drawing.Drawing2D.LinearGradientBrush
        Dim imageBackg5 As Bitmap
        Dim g5 As Graphics
        pPointcolor5_1 = ColorTranslator.FromHtml(eibg5colour1)
        pPointcolor5_2 = ColorTranslator.FromHtml(eibg5colour2)
        bGradient5 = New System.Drawing.Drawing2D.LinearGradientBrush(pPointStart, pPointEnd, pPointcolor5_1, pPointcolor5_2)
        imageBackg5 = New Bitmap(1, eibg5imageheight)
        g5 = Graphics.FromImage(imageBackg5)
        g5.FillRectangle(bGradient5, 0, 0, 1, eibg5imageheight)
        imageBackg5.Save(eiasffolder & "/" & eibg5imagename, Imaging.ImageFormat.Png)
        imageBackg5.Dispose()
        g5.Dispose()
        bGradient5.Dispose()

        pPointEnd = New System.Drawing.Point(0, eibg6imageheight)
        Dim pPointcolor6_1 As System.Drawing.Color
        Dim pPointcolor6_2 As System.Drawing.Color
        Dim bGradient6 As System.Drawing.Drawing2D.LinearGradientBrush
        Dim imageBackg6 As Bitmap
        Dim g6 As Graphics
        pPointcolor6_1 = ColorTranslator.FromHtml(eibg6colour1)
        pPointcolor6_2 = ColorTranslator.FromHtml(eibg6colour2)
        bGradient6 = New System.Drawing.Drawing2D.LinearGradientBrush(pPointStart, pPointEnd, pPointcolor6_1, pPointcolor6_2)
        imageBackg6 = New Bitmap(1, eibg6imageheight)
        g6 = Graphics.FromImage(imageBackg6)
        g6.FillRectangle(bGradient6, 0, 0, 1, eibg6imageheight)
        imageBackg6.Save(eiasffolder & "/" & eibg6imagename, Imaging.ImageFormat.Png)
        imageBackg6.Dispose()
        g6.Dispose()
        bGradient6.Dispose()

        ' This saves to the same path as the earlier eibg1 image, so it draws the same tab-coloured
        ' bottom row.
        pPointEnd = New System.Drawing.Point(0, eibg1imageheight)
        ' This pass reuses bGradient1 and bticks0 from the first eibg1 drawing, which is why both
        ' are disposed only after this block.
        Dim imageBackg1again As Bitmap
        Dim g1again As Graphics
        imageBackg1again = New Bitmap(1, eibg1imageheight)
        g1again = Graphics.FromImage(imageBackg1again)
        g1again.FillRectangle(bGradient1, 0, 0, 1, eibg1imageheight)
        g1again.DrawLine(bticks0, 0, eibg1imageheight - 1, 0, eibg1imageheight)
        imageBackg1again.Save(eiasffolder & "/" & eibg1imagename, Imaging.ImageFormat.Png)
        imageBackg1again.Dispose()
        g1again.Dispose()
        bGradient1.Dispose()
        bticks0.Dispose()

        ' The suffix is appended only once. A label reading Build becomes Build - Ok, and later
        ' runs leave it unchanged because it already contains " - Ok".
        If eibuildbuild.Text.Contains(" - Ok") = False Then
            eibuildbuild.Text = eibuildbuild.Text & " - Ok"
        End If

        On Error GoTo 0
    End Sub

End Class
