using System;
using System.Collections.Generic;
using System.Linq;
using System.Text.RegularExpressions;
using System.Windows.Media;
using NordeDor.Common;

namespace NordeDor.ElviLio.WPFUtilities
{
    // this was ported from VB and there is prefarably a better way of handeling the object returned
    public class ParsedLists
    {
        public List<RTFListFont> listFormats = new List<RTFListFont>();

        public ParsedLists() 
        {
        }
    }

    // some documentation that will be helpful if the enumeration names are confusing : http://www.biblioscape.com/rtf15_spec.htm#Heading96
    // what this file does is that it strips off the specificaton information at the begining of a RTF file. The information contains the
    // list override and list tables as well as the font table and the color table. These will be translated into a way that the paragraph
    // object in a flow document will understand.


    // the order of the tables, ListTable, ListOverrideTable, Color Table and Font Table
    // a list declaration starts with {\list
    // conatins the ID (32 bit random number
    // 9 different levels of indent for each level of list
    public static class RTFParser
    {
        // the toplevel method, usually has one call from the RTFConverter
        // the IDs will be matched up with the indexes and the proper list table entries will be returned
        // a list of RTFList's that match the order of the appearing indexes will be returned
        public static ParsedLists ParseRTF( string rtf, out List<RTFList> outRTFList)
        {


           
            // Both tables stay null until their keyword is met; the \ls branch below is skipped
            // unless both were found, so inline list marks before the tables are ignored.
            List<RTFList> listTable = null;
            List<RTFListOverride> listOverrideTable = null;

            // the list id override table is actually the more important of the two, this contained information on whatever formatting
            // is called in the specific RTF file. The list table that was found is handed back through outRTFList.

            List<int> listIndex = new List<int>();     //the index to find the appropriate list format from the ListTable in

            List<RTFFont> fontTable = null;
            List<Color> colorTable = null;
            List<List<string>> legacyFormatList = new List<List<string>>(); // formats gathered at \pnlvlblt and \pnlvlbody marks
            // Each \ls mark adds one entry here and one to listIndex, so the two lists stay in
            // step and are paired by position in the loop below.
            List<List<string>> formatList = new List<List<string>>(); // a list of lists such that when this returns it will at either an index
            outRTFList = null;                                        // or advance the index in the set of formatList to use in the output
            //                                                        // RTFListFont 

            // program is begin at ParseRTF where the string is going to be used. It is assumed that the string is going to be in RTF format and not
            // just text. So begin reading formatting following the syntax set standards from WordPad. The bulk of this will look at the tables
            try
            {
                // in the operation flow, this MUST go first because one of the formattings will depend on what fonts are available to the program
                fontTable = ParseFontTable(rtf);

                // match a single set of formatting, all can be determined this way
                Regex formatExpression = new Regex(@"(?<literal>\\[A-Za-z]+\-*\d*)\s*");
                // No control word matched means no tables, no list marks, and an empty ParsedLists
                // is returned.
                if (formatExpression.IsMatch(rtf))
                {
                    // starting at the top of the matches, iterate through the set of things
                    for (Match match = formatExpression.Match(rtf); match != null && match.Success; match = match.NextMatch())
                    {
                        // there may be more formats to be sent into the sytem but this is all of the code that will be picked up on as it
                        // is the only really inportant information that is supplied by the RTF formatting
                        if (match.Result("${literal}") == @"\colortbl")
                            colorTable = ParseColorTable(ref match);

                        if (match.Result("${literal}") == @"\listtable")
                        {
                            // this refers the match at listtable to the next match. This skips over the declaration of {\*, adn keeps the newly advanced
                            // match inside of the list table. ParseListTable then gets a list of all of the formatting for each list (I have seen up to 18
                            // different list definitions inside of a RTF file, so the information in output should be sufficient enough for most RTF outputs.
                            match = match.NextMatch();
                            // On return match sits on the first literal that ended the list table,
                            // so the \listoverridetable test just below can still see it in this
                            // same pass.
                            listTable = ParseListTable(ref match, formatExpression);
                            if (listTable != null)
                            {
                                outRTFList = new List<RTFList>();
                                outRTFList.AddRange(listTable.ToArray());
                            }
                        }
                        // this is followed by the listoverridetable, there my be multiple indexs in this list override table. the indexes need to be matched up
                        // with the lists in the list table, and for any list that is found the list keyword is used instead. The benifit to this is that the list
                        // declarations from WordPad are almost always the same and the amount of data that needs to be sent from the Internet is reduced since the
                        // list table is a generic list table, however does not always contain the information used by the RTF file. In the indexes list a number converted
                        // from the actual RTF marks in listIndex are contained for special system parsing down below.
                        if (match.Result("${literal}") == @"\listoverridetable")
                        {
                            // After this call match sits at the last override parsed; the for
                            // loop's NextMatch then steps past it.
                            listOverrideTable = ParseListOverrideTable(ref match, formatExpression);
                        }
                        else if (listTable != null && listOverrideTable != null  && match.Result("${literal}").StartsWith("\\ls"))      //this is the format index mark
                        {
                            //match the regex expression
                            Regex expr = new Regex(@"\\ls\d+");
                            // if it is in fact a \ls???? and can be parsed into its proper number then move onto the next section with in the if statement
                            if (expr.IsMatch(match.Result("${literal}")) && int.TryParse(match.Result("${literal}").Substring(3), out int num))
                            {
                                // ParseInlineFormats advances match up to the next \par, so the
                                // outer loop resumes after that paragraph and any \ls inside it is
                                // not counted twice.
                                List<string> formatTable = ParseInlineFormats(ref match);      // parse the inline formats from the ls    
                                formatList.Add(formatTable);                                   // add to the temporary format list, this will pull information from the list font table
                                listIndex.Add(num);                                            // parsed as a for loop, not neccessary
                            }
                        }
                        else if (match.Result("${literal}").StartsWith(@"\pnlvlblt")) // a special case that may need to be handled that was in the sample I was working off of.
                        {
                            // The marker is put first so GetListFont sets is51 and isBullets
                            // before any later format in the list can override them.
                            List<string> inlineFormats = ParseInlineFormats(ref match);
                            inlineFormats.Insert(0, "\\pnlvlblt");
                            legacyFormatList.Add(inlineFormats);
                        }
                        else if (match.Result("${literal}").StartsWith(@"\pnlvlbody")) // as above, we did not see this is not a supported list structure duplicate the above for \pnlvlblt
                        {
                            List<string> inlineFormats = ParseInlineFormats(ref match);
                            inlineFormats.Insert(0, "\\pnlvlbody");
                            legacyFormatList.Add(inlineFormats);
                        }
                    }
                }
            }
            // just a catch all fault catch to make sure that the filter does not break the entire system (i use this lots)
            catch (Exception e)
            {
                // Any exception leaves the tables parsed so far in place; the conversion below
                // still runs on whatever was collected, possibly with null tables.
                NordeDor.Common.Log.WriteException(e);
            }



            /*******************************************************************
             * This is the section that converts listTable into a List of RTFListFonts
             * 
             * In organization the RTFListFonts will not rely heavily on the details
             * on what list was declared in the rich text format, but will only display
             * the values of the declaration that are actually used in the RTF
             * 
            */


            // create a list of ListFonts to return: if all of the information was obtained
            ParsedLists output = new ParsedLists();
            // if there are no inline indicies and all of the information that was needed to be collected has been collected, well then let the fun begin
            if( listIndex.Count == 0 && legacyFormatList.Count > 0 )
            {
                //parse the format list if it is not empty, we are talking about the "pnlvlbl" (format at top out paths) every now and then
                foreach( List<string> format in legacyFormatList )
                {
                    RTFListFont font = GetListFont( format, colorTable, fontTable );
                    // Only lists that start at the default (-1 when unset) or at 1 are kept; a
                    // \pnstart of any other value drops that entry.
                    if( font.StartAt == -1 || font.StartAt == 1)
                    {
                        output.listFormats.Add( font );
                    }
                }
                return output;
            }

            int k = 0; //index in the list of index and the list of formatLists
            // a foreach on indexes, where each index has a corresponding formatList element following. The formatting in the separate elements is merged
            // and converted into an RTF parsed list which is, and all of the rtf parsed lists are being sent into the main program as the list of listFonts
            // that is needed for information on the String.
            foreach (int ls in listIndex)
            {
                List<string> formatTable = new List<string>();
                int iLvl = 0;

                // A \ls without a paired format entry still gets the list table formats at level
                // 0.
                if (k < formatList.Count)
                {
                    formatTable.AddRange(formatList[k]);  // add the formats to the list of the 

                    //single threaded exposure, does not matter where this goes
                    foreach (string m in formatTable)
                    {
                        if (m.StartsWith("\\ilvl"))
                        {
                            // The text after "\ilvl" is the level number, e.g. "\ilvl2" gives
                            // level 2, used to pick rtflist.level[2].
                            if (int.TryParse(m.Substring(5), out int num))
                            {
                                iLvl = num;
                                break;
                            }
                            else
                            {
                                // invalid Syntax, but will let pass through to subsequent steps
                                break;
                            }
                        }
                    }
                }

                // This assumes listOverrideTable and listTable are set; both are non-null whenever
                // listIndex is non-empty, because \ls is only recorded when both tables exist.
                List<string> formats = GetFormatsFromTable(ls, iLvl, listOverrideTable, listTable);
                if (formats != null)
                {
                    // Table formats are appended after the inline ones, so in GetListFont a value
                    // from the list table overrides the same setting given inline.
                    formatTable.AddRange(formats);
                }
                RTFListFont fonts = GetListFont(formatTable, colorTable, fontTable);

                if (fonts != null)
                {
                    output.listFormats.Add(fonts);
                }
                k++;
            }
            return output;
        }
        // this stuff happends in the GetListFont
        // need to look for the font table index shared between all of the different tables and then return the last font table
        //  things that are set uniquely
        private static RTFListFont GetListFont(List<string> formats, List<Color> colorTable, List<RTFFont> fontTable)
        {
            RTFListFont font = new RTFListFont();
            // Holds the last \li indent seen; it is only used after the loop to infer a level for
            // \pnlvlblt bullets.
            int lastIndent = 0;            // used in li parsing
            foreach (string format in formats)
            {
                if (format == "\\pnlvlbody")
                {
                    font.isBullets = false;
                    font.is51 = true;
                }
                else if (format == "\\pnlvlblt")
                {
                    font.isBullets = true;
                    font.is51 = true;
                }
                else if (format.StartsWith("\\li"))
                {
                    // "\li" also prefixes other words such as "\lin" or "\list"; those fail
                    // TryParse and are ignored.
                    if (int.TryParse(format.Substring(3), out int num))
                    {
                        lastIndent = num;
                    }
                }
                else if (format.StartsWith("\\pnstart"))
                {
                    if (int.TryParse(format.Substring(8), out int n))
                    {
                        font.StartAt = n;
                    }
                }
                else if (format.StartsWith("\\levelstartat"))
                {
                    if (int.TryParse(format.Substring(13), out int n))
                    {
                        font.StartAt = n;
                    }
                }
                else if (format.StartsWith("\\levelnfc"))
                {
                    // "\levelnfcn" must be tested before "\levelnfc" because both share the
                    // prefix; a value of 23 marks a bulleted level, any other number a numbered
                    // one.
                    if (format.StartsWith("\\levelnfcn"))
                    {
                        if (int.TryParse(format.Substring(10), out int n))
                        {
                            if (n == 23)
                            {
                                font.isBullets = true;
                            }
                            else
                            {
                                font.isBullets = false;
                            }
                        }
                    }
                    else if (format.StartsWith("\\levelnfc"))
                    {
                        if (int.TryParse(format.Substring(9), out int n))
                        {
                            if (n == 23)
                            {
                                font.isBullets = true;
                            }
                            else
                            {
                                font.isBullets = false;
                            }
                        }
                    }
                }
                else if (format == "\\pndec")
                {
                    font.ListLevel = 0;
                }
                else if (format == "\\pnucltr")
                {
                    font.ListLevel = 1;
                }
                else if (format == "\\pnlcrm")
                {
                    font.ListLevel = 2;
                }
                else if (format == "\\pnlcltr")
                {
                    font.ListLevel = 3;
                }
                else if (format.StartsWith("\\cf"))    // theme colors are not counted
                {
                    if (int.TryParse(format.Substring(3), out int num))
                    {
                        // colorTable is 1-based as seen from \cf, so \cf1 maps to colorTable[0];
                        // \cf0, a missing colorTable and out-of-range indexes fall back to black.
                        if (num == 0 || colorTable == null || num > colorTable.Count)   // handles either the situation that no color is set or the color is informationally erronious
                        {
                            font.Color = Colors.Black;
                        }
                        else
                        {
                            // e.g. \cf2 with a three-entry table selects colorTable[1].
                            font.Color = colorTable[num - 1];
                        }
                    }
                }
                else if (format.StartsWith("\\fs"))  // make sure that a valid font is getting put in
                {
                    if (int.TryParse(format.Substring(3), out int num))
                    {
                        // now lets accept a true value and write it to the listfont
                        font.FontSize = num;
                    }
                }
                else if (format == "\\b")
                {
                    font.Bold = FontSet.Set;
                }
                else if (format == "\\b0")
                {
                    font.Bold = FontSet.Unset;
                }
                else if (format == "\\i")
                {
                    font.Italic = FontSet.Set;
                }
                else if (format == "\\i0")
                {
                    font.Italic = FontSet.Unset;
                }
                else if (format == "\\u" || format == "\\ul")
                {
                    font.Underline = FontSet.Set;
                }
                else if (format == "\\u0" || format == "\\ulnone")
                {
                    font.Underline = FontSet.Unset;
                }
                else if (format.StartsWith(@"\f") && int.TryParse(format.Substring(2), out int n))
                {
                    // fontTable is null when ParseFontTable found no entries; no font name is
                    // then set.
                    foreach (RTFFont rtffont in fontTable ?? new List<RTFFont>())
                    {
                        if (n == rtffont.index)
                        {
                            font.FontName = rtffont.fontname.Trim();
                            break;
                        }
                    }
                }
            }

            // if the indentation is going to be an issue, and the properties have been set to accept a type of pnlvlblt then we need to infer that this is a 
            // special character that may be sent into a 4 position indentation and offset characters by levels so that they can produced the proper bullet
            if (font.ListLevel == -1)
            {
                if (font.isBullets && font.is51)
                {
                    // Each level is 720 further in, starting at 500: 500, 1220, 1940, 2660 give
                    // levels 0 to 3; any other indent falls back to level 0.
                    switch (lastIndent)          // 500, 1220, 1940 and 2660 are probably additions of character locations so we can use this inferred indexing to determine offset position
                    {
                        case 500:
                            font.ListLevel = 0;
                            break;

                        case 1220:
                            font.ListLevel = 1;
                            break;

                        case 1940:
                            font.ListLevel = 2;
                            break;

                        case 2660:
                            font.ListLevel = 3;
                            break;

                        default:
                            font.ListLevel = 0;
                            break;
                    }
                }
            }


            return font;
        }

        private static List<RTFFont> ParseFontTable(string rtf)
        {
            List<RTFFont> fontTable = new List<RTFFont>();
            try
            {
                string fonttbltext = "";
                int bracecount = 0;
                // IndexOf returns -1 when no font table exists, and the i > 0 test then skips the
                // loop; a table at position 0 is also skipped.
                for (int i = rtf.IndexOf(@"{\fonttbl"); i > 0 && i < rtf.Length; ++i) // walk the {\fonttbl group until its braces are balanced again
                {
                    if (rtf[i] == '{')
                    {
                        ++bracecount;
                    }
                    else if (rtf[i] == '}')
                    {
                        --bracecount;
                    }
                    else if (rtf[i] == '\r' || rtf[i] == '\n')                      // line breaks are left out of the collected text
                        continue;
                    
                        // Braces are appended too, so the text still starts with "{\fonttbl" and
                        // ends with the closing "}".
                        fonttbltext += rtf[i];
                    

                    // The first character is '{', so the count drops to 0 only at the brace that
                    // closes the whole font table.
                    if (bracecount == 0)
                        break;
                }

                // The 9 characters removed are "{\fonttbl"; the Remove below drops the closing
                // "}", leaving only the inner font groups.
                fonttbltext = fonttbltext.Substring(9);         //Site data package was not used pratically so an additional 9 tags are cliped off
                fonttbltext = fonttbltext.Remove(fonttbltext.Length - 1);

                                                                // the copyright section that may be of which is just removed
                string identifierChunk = @"(?<idc>\{\\\*\\[^\}]+\})";
                string charsetChunk = @"\\fcharset\d+|\\fprq\d+|\\cpg\d+";
                string majorLevelChunk = @"\\flomajor|\\fhimajor|\\fdbmajor|\\fbimajor|\\flominor|\\fhiminor|\\fdbminor|\\fbiminor";
                string familyChunk = @"\\fnil|\\froman|\\fswiss|\\fmodern|\\fscript|\\fdecor|\\ftech|\\fbidi ";
                // The name may hold letters, digits, spaces, '@' and parentheses; the space after
                // a control word can be captured as part of the name, hence the Trim in
                // GetListFont.
                string fontNameChunk = @" ??(?<name>([a-zA-Z0-9]|\s|\@|\(|\))+)";
                string indexChunk = @"\\f(?<index>\d+)";
                string fontInforChunk = @"(?<fontinfo>(" + majorLevelChunk + "|" + indexChunk + "|" + familyChunk + "|" + charsetChunk + "|" + fontNameChunk + "|" + identifierChunk + @")+\;)";

                fontTable = new List<RTFFont>();
                Regex expr = new Regex(@"\{" + fontInforChunk + @"\}");
                if (expr.IsMatch(fonttbltext))
                {
                    for (Match m = expr.Match(fonttbltext); m != null && m.Success; m = m.NextMatch())
                    {
                        RTFFont font = new RTFFont();
                        font.fontname = m.Result("${name}");
                        // If no \f<n> was captured, index stays 0.
                        if (int.TryParse(m.Result("${index}"), out int index))    // index should always be positive, non-negative
                        {
                            font.index = index;
                        }
                        fontTable.Add(font);
                    }
                }
                else
                {
                    // With no font groups the caller gets null rather than an empty list.
                    return null;
                }
            }
            catch (Exception ex)
            {
                NordeDor.Common.Log.WriteException(ex);
            }
            return fontTable;
        }

        // this method is used in the ParseRTF data to look at the current inline declarations of the RTF.
        private static List<string> GetFormatsFromTable(int index, int level, List<RTFListOverride> listOverrides, List<RTFList> listTable)
        {
            // now that we have obtained the list overrrides, we need to obtain formatting for the list data
            foreach (RTFListOverride rtflistoverride in listOverrides)
            {
                // fin gthe index of one of the indexes in the list overrides, make sure that the lists are defined somewhere
                if (rtflistoverride.index == index)   //found list in overrides
                {
                    if (listTable != null)
                    {
                        foreach (RTFList rtflist in listTable)   // find a matching index in the list table
                        {
                            if (rtflistoverride.listid == rtflist.id) // if the ids have been matched, and the row has be found : return the list format data
                            {
                                // level comes from \ilvl and is not range-checked; a level past
                                // the list's defined levels throws.
                                return rtflist.level[level];
                            }
                        }
                    }
                }
            }
            // return a new set of strings, empty, because that will cause them to fail in the lower levels of data set selection and be ignored ...
            return new List<string>();
        }

        /// <summary>
        /// Gathers every control word after m up to and including the next \par; m is left on the
        /// \par, or on a failed match at the end of the text.
        /// </summary>
        private static List<string> ParseInlineFormats(ref Match m)
        {
            List<string> inlineFormats = new List<string>();

            while (m != null && m.Success && m.Result("${literal}") != "\\par")
            {
                m = m.NextMatch();

                if (m.Success)
                {
                    inlineFormats.Add(m.Result("${literal}"));
                }

            }
            return inlineFormats;
        }

        /// <summary>
        /// Only the \redN \greenN \blueN triples are read; each \blue completes one colour and adds
        /// it, so a colour missing \blue is never stored.
        /// </summary>
        private static List<Color> ParseColorTable(ref Match m)
        {
            // only inforrmation being parsed here is the set of RGB colors
            List<Color> colorTable = new List<Color>();
            // Declared outside the loop so \green and \blue write into the colour started by the
            // latest \red.
            Color col = new Color();
            while (m != null && m.Success)
            {
                string literal = m.Result("${literal}");
                // if matches one of the aoformentioned, skip becaue we do not need the theme color
                if (!literal.StartsWith(@"\colortbl") && !literal.StartsWith(@"\ctint") &&
                   !literal.StartsWith(@"\cshade") && !literal.StartsWith(@"\cmaindarkone") &&
                   !literal.StartsWith(@"\cmainlightone") && !literal.StartsWith(@"\cmaindarktwo") &&
                   !literal.StartsWith(@"\cmainlighttwo") && !literal.StartsWith(@"\caccentone") &&
                   !literal.StartsWith(@"\caccenttwo") && !literal.StartsWith(@"\caccentthree") &&
                   !literal.StartsWith(@"\caccentfour") && !literal.StartsWith(@"\caccentfive") &&
                   !literal.StartsWith(@"\caccentsix") && !literal.StartsWith(@"\chyperlink") &&
                   !literal.StartsWith(@"\cfollowedhyperlink") && !literal.StartsWith(@"\cbackgroundone") &&
                   !literal.StartsWith(@"\ctextone") && !literal.StartsWith(@"\cbackgroundtwo") &&
                   !literal.StartsWith(@"\ctexttwo"))
                {

                    if (literal.StartsWith(@"\red"))
                    {
                        col = new Color();
                        // Fully opaque; RTF colours carry no alpha.
                        col.A = 255;

                        if (int.TryParse(literal.Substring(4), out int num)) // +4 is for skipping the '\red' mark if we match the red value that is needed
                        {
                            // The cast keeps only the low byte, so values above 255 wrap.
                            col.R = (byte)num;
                        }
                    }
                    else if (literal.StartsWith(@"\green"))
                    {
                        if (int.TryParse(literal.Substring(6), out int num))
                        {
                            col.G = (byte)num;
                        }
                    }
                    else if (literal.StartsWith(@"\blue"))
                    {
                        if (int.TryParse(literal.Substring(5), out int num))
                        {
                            col.B = (byte)num;
                        }
                        colorTable.Add(col);
                    }
                    // do not need to parse the rest of the fonttable, there are eight different categories however which are listed 
                    // as red, blue and green : these and the others in general do not need to be handled becaus this information will never
                    // be used in any actual RTF documents. These items are called theme colors and recommend that they be treated as 32BIT (ARGB)
                    // for the color codes.
                    else
                    {
                        // Any other control word ends the table; m is left on it, and the caller's
                        // loop then moves on to the next match.
                        return colorTable;
                    }
                }
                m = m.NextMatch();
            }
            return colorTable;
        }

        /// <summary>
        /// Used as a guard in ParseListTable: the list table keeps being read only while the
        /// current literal is one of these list keywords.
        /// </summary>
        private static bool IsExpectedParseListLiteral(string literal)
        {
            if (literal.StartsWith("\\leveltemplateid") || literal.StartsWith("\\listlevel") || literal.StartsWith("\\listid") ||
                literal.StartsWith("\\listlevel") || literal.Equals("\\list") || literal.StartsWith("\\listtemplateid") ||
                literal.StartsWith("\\listhybrid") || literal.StartsWith("\\listname") || literal.StartsWith("\\levelnfc") ||
                literal.StartsWith("\\levelnfcn") || literal.StartsWith("\\leveljc") || literal.StartsWith("\\leveljcn") ||
                literal.StartsWith("\\levelstartat") || literal.StartsWith("\\listlevel") || literal.StartsWith("\\listoverride") ||
                literal.StartsWith("\\listname") || literal.StartsWith("\\lvtentative") || literal.StartsWith("\\levelold") ||
                literal.StartsWith("\\levelprev") || literal.StartsWith("\\levelprevspace") || literal.StartsWith("\\listname") ||
                literal.StartsWith("\\levelindent") || literal.StartsWith("\\levelspace") || literal.StartsWith("leveltext") ||
                literal.StartsWith("\\levelnumbers") || literal.StartsWith("\\levelfollow") || literal.StartsWith("\\levellegal") ||
                literal.StartsWith("\\levelnorestart") || literal.StartsWith("\\levelpicture") || literal.StartsWith("\\lfolevel") ||
                literal.StartsWith("\\ls") || literal.Equals("\\listpicture"))
                return true;

            return false;
        }

        private static List<RTFList> ParseListTable(ref Match m, Regex rex)
        {
            List<RTFList> rtflist = new List<RTFList>();
            // Stops at \listoverride so the override table is left for the caller, and at any
            // unexpected literal so the rest of the document is not read as lists.
            while (m != null && m.Success
                   && !m.Result("${literal}").StartsWith("\\listoverride") && IsExpectedParseListLiteral(m.Result("${literal}")))
            {
                if (m.Result("${literal}").StartsWith("\\listpicture"))
                {
                    ParseListPicture(ref m);
                }
                // Each pass must advance m; ParseList always moves on at least one match or
                // returns on a literal that ends the loop above.
                rtflist.Add(ParseList(ref m));
            }

            return rtflist;
        }

        // do nothing with it really just advance to the next match (this is not documented as a keyword for list tables
        private static void ParseListPicture(ref Match m)
        {
            while (m != null && m.Success && m.Result("${literal}") != "\\list")
                m = m.NextMatch();
        }

        /// <summary>
        /// Reads one {\list ...} group; m ends on the last literal of this list or on the literal
        /// that ended it.
        /// </summary>
        private static RTFList ParseList(ref Match m)
        {
            RTFList newList = new RTFList();

            while (m != null && m.Success)
            {
                string literal = m.Result("${literal}");

                // Template ids are followed by \'NN hex literals, which ParseTemplateID skips.
                if (literal.StartsWith("\\leveltemplateid") || literal.StartsWith("\\levelnumbers"))
                {
                    ParseTemplateID(ref m);
                }
                else if (literal.StartsWith("\\listlevel"))
                {
                    do
                    {
                        m = m.NextMatch();
                        // Each level's formats are added in order, so level[n] is list level n as
                        // later indexed by \ilvl.
                        newList.level.Add(ParseListLevel(ref m));          // this function tracks whether or not it is reached one of the 9 listlevels supported by word
                    }
                    while (m.Success && m.NextMatch().Success &&
                           m.NextMatch().Result("${literal}").StartsWith("\\listlevel"));        

                    // A following \list starts the next list, so this one ends here and the
                    // caller's loop steps onto that \list.
                    if (m.NextMatch().Success && m.NextMatch().Result("${literal}") == "\\list")  // this obstructs the system from entering the next list (end marker)
                    {
                        m = m.NextMatch();
                        return newList;
                    }
                }
                else if (literal.StartsWith("\\listid"))            // set the ID for the current list so that it can be refered to upon list format selection
                {
                    if (long.TryParse(literal.Substring(7), out long id)) 
                    {
                        newList.id = id;
                    }
                    // A \listid not followed by levels ends the list; m moves past it so the
                    // caller starts on the next literal.
                    if (!m.NextMatch().Result("${literal}").StartsWith("\\listlevel"))  // if our next piece of information is not the list level then do not set a blt type
                    {
                        m = m.NextMatch();
                        return newList;
                    }
                }
                // anything that is not part of a list declaration is a terminator for the current list
                else if (literal != "\\list" && !literal.StartsWith("\\listtemplateid") && !literal.StartsWith("\\listhybrid") &&
                         !literal.StartsWith("\\listsimple") && !literal.StartsWith("\\listrestarthdn") && !literal.StartsWith("\\liststyleid") &&
                         !literal.StartsWith("\\liststylename") && !literal.StartsWith("\\listname"))
                {
                    return newList;
                }
                m = m.NextMatch();
            }
            return newList;
        }

        // the operational "turnaround" in this class... the formatting is followed and will set the entire format of the rest of the RTFList
        // until a \listname keyword is set
        private static List<string> ParseListLevel(ref Match m)
        {
            List<string> formatList = new List<string>();
            while (m != null && m.Success)
            {
                string literal = m.Result("${literal}");
                // just skip over the statement
                if (literal == "\\r" || literal == "\\n" || literal.StartsWith("\\leveljc") || literal.StartsWith("\\leveljcn") ||
                    literal.StartsWith("\\levelfollow") || literal.StartsWith("\\levelspace") || literal.StartsWith("\\levelindent") ||
                    literal.StartsWith("leveltext"))
                {
                }
                else
                {
                    formatList.Add(literal);

                    // Peeking ahead leaves m on the last literal of this level, so the caller's
                    // NextMatch lands on the terminator.
                    if (m.NextMatch().Result("${literal}").StartsWith("\\listlevel") ||
                        m.NextMatch().Result("${literal}").StartsWith("\\listoverride") ||
                        m.NextMatch().Result("${literal}").StartsWith("\\listname") ||
                        m.NextMatch().Result("${literal}") == "\\list")
                    {
                        return formatList;
                    }
                }
                m = m.NextMatch();
            }
            return formatList;
        }

        // TemplateIDs are usually the same for all lists, but since we do not really care about any templateIDs, 
        // we will just dispose of them, as wordpad tends to use them very liberally (compare files) in its Lists.
        private static void ParseTemplateID(ref Match m)
        {
            // Matches \' followed by digits, as in the hex bytes after \leveltemplateid; the first
            // literal that does not match ends the skip with m on it.
            string restring = @"\\\'\d+";
            Regex rex = new Regex(restring);
            while (m != null && m.Success)
            {
                string literal = m.Result("${literal}");
                if (!rex.IsMatch(literal))
                {
                    return;
                }
                m = m.NextMatch();
            }
        }

        private static List<RTFListOverride> ParseListOverrideTable(ref Match m, Regex rex)
        {
            List<RTFListOverride> rslt = new List<RTFListOverride>();

            while (m != null && m.Success)
            {
                string literal = m.Result("${literal}");
                // dissipate if it matches the listOverride table
                if (literal.StartsWith("\\listoverridetable"))
                {
                    // do nothing
                }
                else if (literal.StartsWith("\\listoverride"))
                {
                    rslt.Add(ParseListOverrides(ref m, rex));
                    // Ends as soon as the next literal is not another \listoverride, so m is left
                    // on the last one parsed.
                    if (!(m.NextMatch().Success) || !(m.NextMatch().Result("${literal}").StartsWith("\\listoverride")))
                    {
                        return rslt;
                    }
                }
                else
                {
                    return rslt;
                }
                m = m.NextMatch();
            }
            return rslt;
        }

        private static RTFListOverride ParseListOverrides(ref Match m, Regex rex)
        {
            // The \listid is read before the \ls that closes the override; when \ls is met the
            // override is returned.
            RTFListOverride override_ = new RTFListOverride();
            while (m != null && m.Success)
            {
                string literal = m.Result("${literal}");
                if (literal.StartsWith("\\listid"))
                {

                    if (long.TryParse(literal.Substring(7), out long id))
                    {
                        override_.listid = id;
                    }
                }
                else if (literal.StartsWith(@"\ls"))
                {
                    if (int.TryParse((literal.Substring(3)), out int n))
                    {
                        override_.index = n;
                    }

                    // Override levels are walked only to move m past them; their formats are not
                    // kept.
                    if (m.NextMatch().Success && m.NextMatch().Result("${literal}") == "\\lfolevel")
                    {
                        do
                        {
                            m = m.NextMatch();
                            ParseLfoLevel(ref m);

                        }
                        while (m != null && m.Success && m.NextMatch().Success && m.NextMatch().Result("${literal}") == "\\lfolevel");
                    }
                    return override_;
                }
                else if (literal.StartsWith("\\rsidtbl"))
                {
                    // \rsidtbl follows the override table, so it ends this override.
                    return override_;
                }

                m = m.NextMatch();
            }
            return override_;
        }

        /// <summary>
        /// Skips one \lfolevel group, including any nested \listlevel groups; m is left on the last
        /// literal consumed.
        /// </summary>
        public static void ParseLfoLevel(ref Match m)
        {
            while (m != null && m.Success)
            {
                string literal = m.Result("${literal}");
                if (literal == "\\lfolevel" || literal.StartsWith("\\listoverrideformat") || literal == "\\listoverridestartat")
                {
                    // skip over these and move on to the next match
                }
                else if (literal == "\\listlevel")
                {
                    do
                    {
                        m = m.NextMatch();
                        ParseListLevel(ref m);
                    }
                    while (m.Success && m.NextMatch().Success && m.NextMatch().Result("${literal}").StartsWith("\\listlevel"));
                    return;
                }
                else
                {
                    return;       
                }
                m = m.NextMatch();
            }
        }
    }

    public class RTFList
    {
        public RTFList()
        {
            id = 0;
            level = new List<List<String>>();
        }

        public long id { get; set; }
        public List<List<String>> level { get; set; }
    }

    public class RTFListOverride
    {
        public int index { get; set; }
        public long listid { get; set; }
    }

    public class RTFFont
    {
        public int index { get; set; }
        public string fontname { get; set; }
    }

    public enum FontSet
    {
        Unspecified = 0,
        Unset = 1,
        Set = 2
    }

    public class RTFListFont
    {

        public string FontName = "";
        public int FontSize = -1;
        public FontSet Bold;
        public FontSet Italic;
        public FontSet Underline;
        public System.Nullable<System.Windows.Media.Color> Color = null;                    // NULlable object used here
        public bool is51 = false;
        public bool isBullets = true;
        public int ListLevel = -1;
        public int StartAt = -1;
    }

    [System.CLSCompliant(false)]
    public enum LineSpacing
    {
        One = 0,
        OnePointFive = 1,
        Two = 2,
        Undefined = -1
    }

    [System.CLSCompliant(false)]
    public enum ListType
    {
        Unset = 0,
        Bulleted = 1,
        Numbered = 3
    }
}
