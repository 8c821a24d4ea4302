/*
 * Reads an xlsx package into an XLSWorkBook. The constructor unpacks the zip archive into a
 * temporary folder, ReadWorkbook parses the theme, shared strings, styles and each worksheet XML
 * from that folder, and Dispose or the finalizer removes the folder and any temporary copy of the
 * input. The parsing steps share state through fields: the theme's colour list feeds ReadColor,
 * the style lists are filled in document order so that numeric ids in style and cell records can
 * find entries by position, and string cells look up the shared string list. For this reason
 * ReadWorkbook loads the theme before styles, cell style records before cell records, and shared
 * strings before sheets. Tints are applied by converting a colour to HSL, changing its luminance
 * and converting it back.
 */
using System;
using System.IO;
using System.Collections;
using System.Collections.Generic;
using System.Text;
using Ionic.Utils.Zip;
using System.Drawing;
using System.Xml;
using Bytescout.OpenXml;
using Bytescout.XLS;
using Bytescout.XLS.Constants;
using Bytescout.XLS.BaseClasses;

namespace App.Xlsx
{
    /// <summary>
    /// Owns a temporary extraction folder on disk for its whole lifetime, so callers should dispose
    /// it once ReadWorkbook has returned.
    /// </summary>
    internal class XlsxWorkbookReader : IDisposable
    {
        /// <summary>
        /// Built from a name returned by GetTempFileName, with that file deleted at once so the
        /// name can be used as a directory for the extracted package parts.
        /// </summary>
        private string extractFolder;  // folder where xlsx will be extracted
        /// <summary>
        /// Set only when the input is not a FileStream. In that case it holds the path of the copy
        /// the archive is read from. Otherwise it stays null, and the File.Exists checks in Dispose
        /// and the finalizer return false for it.
        /// </summary>
        private string tempFile;  // the temp file, which will be deleted

        /// <summary>
        /// Fonts from styles.xml in document order; a fontId in an xf record is an index into this
        /// list, as GetFont uses it.
        /// </summary>
        private List<BiffFont> fonts;
        /// <summary>
        /// Fills in document order; fillId in an xf record indexes this list in
        /// CreateExtendedFormat.
        /// </summary>
        private List<Fill> fills;
        /// <summary>
        /// Borders in document order; borderId in an xf record indexes this list in
        /// CreateExtendedFormat.
        /// </summary>
        private List<Border> borders;
        /// <summary>
        /// Master style records (cellStyleXfs); an xfId attribute on a cell record points into this
        /// list, so it must be complete before cellXfs is read.
        /// </summary>
        private List<XF> cellStyleXfs;
        /// <summary>
        /// Cell format records (cellXfs); the position of a record here is the style index that
        /// CreateExtendedFormat and GetFont take.
        /// </summary>
        private List<XF> cellXfs;
        /// <summary>
        /// Shared strings in the order of their si elements; a cell of type "s" stores an index
        /// into this list.
        /// </summary>
        private ArrayList sharedStrings;
        /// <summary>
        /// Theme colours in the order of the clrScheme children that ReadColorScheme recognised;
        /// ReadColor indexes it for theme colours.
        /// </summary>
        private List<ColorSchemeElement> colorScheme;

        /// <summary>
        /// Unpacks the archive right away, so a stream that is not a valid zip fails here and not
        /// in ReadWorkbook. When the argument is a FileStream it is closed by this constructor and
        /// must not be used by the caller afterwards.
        /// </summary>
        public XlsxWorkbookReader(Stream stream)
        {
            /*
             Распаковка осуществляется в папку, на которую указывает переменная
             extractFolder, содержимое которой берется из значения GetTempFileName,
             а созданный файл удаляется непосредственно тут же, поскольку нам
             нужно только сгенерированное имя
             */

            extractFolder = Path.GetTempFileName();
            File.Delete(extractFolder);
            ZipFile archive;
            string archiveName;
            // Если мы передали в конструктор класса поток, указывающий на файл
            if (stream is FileStream)
            {
                //Путь к файлу
                archiveName = ((FileStream)stream).Name;
                //Закрываем поток в связи с ненадобностью
                stream.Close();
                //Читаем архив формата xlsx
                archive = ZipFile.Read(archiveName);
                //Распаковываем файл в директорию, описанную в переменной extractFolder
                ExtractArchive(archive, extractFolder);
            }
            //Если мы передали в конструктор класса поток, указывающий на область памяти
            else
            {
                //Индексируем файл, сразу в массив байтов 
                byte[] buffer = new byte[stream.Length];
                //Перемещает в него данные, начиная с нулевого байта
                stream.Read(buffer, 0, (int)stream.Length);
                //Возвращаем путь к файлу с выбранным нами же именем
                tempFile = Path.GetTempFileName();
                //Связываем переменную filestream с файлом
                FileStream filestream = new FileStream(tempFile, FileMode.Open, FileAccess.ReadWrite);
                //Записывает в файл вышеуказанный массив
                filestream.Write(buffer, 0, (int)stream.Length);
                // The copy is closed before ZipFile.Read opens it by name, so its bytes are
                // written out and the file is no longer held open by this stream.
                filestream.Close();
                //Читаем архив формата xlsx
                archive = ZipFile.Read(filestream.Name);
                //Распаковываем файл в директорию, описанную в переменной extractFolder
                ExtractArchive(archive, extractFolder);
            }
        }

        /// <summary>
        /// Extracts entries one at a time and checks each before extracting it. When a check fails,
        /// entries processed before it are already on disk and stay there until Dispose removes the
        /// folder.
        /// </summary>
        private static void ExtractArchive(ZipFile archive, string folder)
        {
            // The root is normalised to end in exactly one separator. This keeps a prefix test
            // from matching a sibling folder: with root C:\t\abc\, a target C:\t\abcd\x does not
            // start with it.
            string root = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar;
            foreach (ZipEntry entry in archive)
            {
                // GetFullPath resolves ".." segments. An entry named ../x.xml under root C:\t\abc\
                // becomes C:\t\x.xml, fails the StartsWith test below and raises the exception.
                string target = Path.GetFullPath(Path.Combine(root, entry.FileName));
                if (!target.StartsWith(root, StringComparison.OrdinalIgnoreCase))
                {
                    throw new OpenXMLParserException("Archive entry is outside the extraction folder");
                }
                entry.Extract(folder);
            }
        }

        /// <summary>
        /// Builds a new workbook from the extracted parts. It resets every style list first, so a
        /// second call rebuilds them rather than appending. styles.xml and workbook.xml must exist,
        /// while the theme and shared strings parts may be missing.
        /// </summary>
        public XLSWorkBook ReadWorkbook()
        {
            XLSWorkBook result = new XLSWorkBook();

            fonts = new List<BiffFont>();
            fills = new List<Fill>();
            borders = new List<Border>();
            cellStyleXfs = new List<XF>();
            cellXfs = new List<XF>();
            colorScheme = new List<ColorSchemeElement>();

            // Загрузка темы
            FileStream fs;
            // The theme part is optional: some writers leave it out.
            if (File.Exists(extractFolder + @"\xl\theme\theme1.xml"))
            {
            fs = new FileStream(extractFolder + @"\xl\theme\theme1.xml", FileMode.Open, FileAccess.Read);
            // Must run before LoadStyles, because font, fill and border colours given as theme
            // indexes are looked up in colorScheme while styles are read.
            LoadTheme(fs);
            fs.Close();
            }

            // Загрузка значений общих строк
            if (File.Exists(extractFolder + @"\xl\sharedStrings.xml"))
            {
                fs = new FileStream(extractFolder + @"\xl\sharedStrings.xml", FileMode.Open, FileAccess.Read);
                sharedStrings = LoadSharedStrings(fs);
                fs.Close();
            }
            else
            {
                // With no shared strings part the list is empty, so any cell of type "s" would
                // fail when ReadCell indexes it.
                sharedStrings = new ArrayList();
            }

            // Загрузка стилей
            fs = new FileStream(extractFolder + @"\xl\styles.xml", FileMode.Open, FileAccess.Read);
            LoadStyles(fs, result);
            fs.Close();

            // Загрузка рабочих книг
            XmlDocument xml = new XmlDocument();
            // Setting the resolver to null stops the parser from fetching external DTDs or
            // entities named in the package XML. The same setting is used for every part loaded in
            // this class.
            xml.XmlResolver = null;
            fs = new FileStream(extractFolder + @"\xl\workbook.xml", FileMode.Open, FileAccess.Read);
            xml.Load(fs);
            fs.Close();

            // The XmlNode indexer matches child elements by qualified name, so this finds workbook
            // and sheets only when they are written without a namespace prefix.
            XmlNode workbookNode = xml["workbook"]["sheets"];
            foreach (XmlNode n in workbookNode.ChildNodes)
            {
                // The sheet is added first, so Count is its 1-based position. The part file is
                // picked from that position, not from the sheet's relationship id: the third sheet
                // element reads worksheets\sheet3.xml.
                result.Worksheets.Add(n.Attributes["name"].InnerText);
                int id = result.Worksheets.Count;
                // Подгрузка отдельно каждой рабочей книги
                fs = new FileStream(extractFolder + @"\xl\worksheets\sheet" + id.ToString() + ".xml", FileMode.Open, FileAccess.Read);
                // The new worksheet sits at position id - 1 in the collection, so each sheet file
                // fills the sheet that was just added for it.
                LoadWorksheet(fs, sharedStrings, result.Worksheets[id - 1]);
                fs.Close();
            }

            return result;
        }

        /// <summary>
        /// Reads the colour scheme from the theme part. The indexer chain requires the elements to
        /// carry the "a:" prefix exactly as written here.
        /// </summary>
        private void LoadTheme(Stream stream)
        {
            XmlDocument xml = new XmlDocument();
            xml.XmlResolver = null;
            xml.Load(stream);
            XmlNode clrSchemeNode = xml["a:theme"]["a:themeElements"]["a:clrScheme"];
            ReadColorScheme(clrSchemeNode);
        }

        /// <summary>
        /// Adds one entry per child of the colour scheme, in document order, and takes the colour
        /// from that child's first element. A child whose first element is not one of the five
        /// kinds below adds nothing, so every later entry moves down one place and theme indexes in
        /// ReadColor shift with it.
        /// </summary>
        private void ReadColorScheme(XmlNode schemeNode)
        {
            XmlNode colorNode;
            int r, g, b;
            ushort hue, sat, lum;
            foreach (XmlNode n in schemeNode.ChildNodes)
            {
                colorNode = n.FirstChild;
                switch (colorNode.Name)
                {
                    case "a:sysClr":
                        // Only the val attribute is used; the system name is mapped to a
                        // SystemColors value by GetSystemColor, and an unknown name throws.
                        colorScheme.Add(new ColorSchemeElement(n.Value, GetSystemColor(colorNode.Attributes["val"].Value)));
                        break;
                    case "a:srgbClr":
                        // The hex value is parsed as a single 32-bit ARGB integer. With eight
                        // digits the first two are alpha, for example FF4F81BD gives opaque
                        // R=0x4F, G=0x81, B=0xBD.
                        // With six digits there is no alpha, and the colour is taken as opaque.
                        int argb = int.Parse(colorNode.Attributes["val"].Value, System.Globalization.NumberStyles.HexNumber);
                        // With six digits the parsed value has zero in its top byte; OR-ing in
                        // 0xFF000000 makes it opaque. For example 4F81BD becomes FF4F81BD.
                        if (colorNode.Attributes["val"].Value.Length <= 6) argb |= unchecked((int)0xFF000000);
                        colorScheme.Add(new ColorSchemeElement(n.Value, Color.FromArgb(argb)));
                        break;
                    case "a:scrgbClr":
                        r = int.Parse(colorNode.Attributes["r"].Value);
                        g = int.Parse(colorNode.Attributes["g"].Value);
                        b = int.Parse(colorNode.Attributes["b"].Value);
                        // The three values go straight to Color.FromArgb, which throws
                        // ArgumentException for any component outside 0 to 255.
                        colorScheme.Add(new ColorSchemeElement(n.Value, Color.FromArgb(r, g, b)));
                        break;
                    case "a:prstClr":
                        colorScheme.Add(new ColorSchemeElement(n.Value, GetPresetColor(colorNode.Attributes["val"].Value)));
                        break;
                    case "a:hslClr":
                        // The three values are parsed as ushort, so any value above 65535 or below
                        // zero throws OverflowException before the colour is built.
                        hue = ushort.Parse(colorNode.Attributes["hue"].Value);
                        sat = ushort.Parse(colorNode.Attributes["sat"].Value);
                        lum = ushort.Parse(colorNode.Attributes["lum"].Value);
                        // HslToRgb takes hue in units of 1/6000 degree and saturation and
                        // luminance in units of 1/100000, so the parsed numbers are passed to it
                        // unchanged.
                        colorScheme.Add(new ColorSchemeElement(n.Value, HslToRgb((uint)hue, (uint)sat, (uint)lum)));
                        break;
                    default:
                        break;
                }
            }
        }

        /// <summary>
        /// Maps a system colour name to the matching SystemColors value of the running machine, so
        /// the result depends on the desktop settings. btnText and captionText both map to
        /// ControlText, and any name not listed throws OpenXMLParserException.
        /// </summary>
        private static Color GetSystemColor(string val)
        {
            switch (val)
            {
                case "3dDkShadow":
                    return SystemColors.ControlDark;
                case "3dLight":
                    return SystemColors.ControlLight;
                case "activeBorder":
                    return SystemColors.ActiveBorder;
                case "activeCaption":
                    return SystemColors.ActiveCaption;
                case "appWorkspace":
                    return SystemColors.AppWorkspace;
                case "background":
                    return SystemColors.Desktop;
                case "btnFace":
                    return SystemColors.ButtonFace;
                case "btnHighlight":
                    return SystemColors.ButtonHighlight;
                case "btnShadow":
                    return SystemColors.ButtonShadow;
                case "btnText":
                    return SystemColors.ControlText;
                case "captionText":
                    return SystemColors.ControlText;
                case "gradientActiveCaption":
                    return SystemColors.GradientActiveCaption;
                case "gradientInactiveCaption":
                    return SystemColors.GradientInactiveCaption;
                case "grayText":
                    return SystemColors.GrayText;
                case "highlight":
                    return SystemColors.Highlight;
                case "highlightText":
                    return SystemColors.HighlightText;
                case "hotLight":
                    return SystemColors.HotTrack;
                case "inactiveBorder":
                    return SystemColors.InactiveBorder;
                case "inactiveCaption":
                    return SystemColors.InactiveCaption;
                case "inactiveCaptionText":
                    return SystemColors.InactiveCaptionText;
                case "infoBk":
                    return SystemColors.Info;
                case "infoText":
                    return SystemColors.InfoText;
                case "menu":
                    return SystemColors.Menu;
                case "menuBar":
                    return SystemColors.MenuBar;
                case "menuHighlight":
                    return SystemColors.MenuHighlight;
                case "menuText":
                    return SystemColors.MenuText;
                case "scrollBar":
                    return SystemColors.ScrollBar;
                case "window":
                    return SystemColors.Window;
                case "windowFrame":
                    return SystemColors.WindowFrame;
                case "windowText":
                    return SystemColors.WindowText;
                default:
                    throw new OpenXMLParserException("Wrong value of SystemColorVal attribute");
            }
        }

        /// <summary>
        /// Turns a preset colour name into a known colour name by widening its prefix: dk becomes
        /// Dark, lt becomes Light and med becomes Medium. For example dkSlateBlue gives
        /// DarkSlateBlue and medVioletRed gives MediumVioletRed. Names without these prefixes are
        /// passed to Color.FromName as they are.
        /// </summary>
        private static Color GetPresetColor(string val)
        {
            switch (val)
            {
                case "dkBlue":
                case "dkCyan":
                case "dkGoldenrod":
                case "dkGray":
                case "dkGreen":
                case "dkKhaki":
                case "dkMagenta":
                case "dkOliveGreen":
                case "dkOrange":
                case "dkOrchid":
                case "dkRed":
                case "dkSalmon":
                case "dkSeaGreen":
                case "dkSlateBlue":
                case "dkSlateGray":
                case "dkTurquoise":
                case "dkViolet":
                    StringBuilder temp = new StringBuilder();
                    temp.Append("Dark");
                    // Substring(2) drops the two-letter prefix: dkOrange gives Orange, which is
                    // appended to Dark.
                    temp.Append(val.Substring(2));
                    return Color.FromName(temp.ToString());
                case "ltBlue":
                case "ltCoral":
                case "ltCyan":
                case "ltGoldenrodYellow":
                case "ltGray":
                case "ltGreen":
                case "ltPink":
                case "ltSalmon":
                case "ltSeaGreen":
                case "ltSkyBlue":
                case "ltSlateGray":
                case "ltSteelBlue":
                case "ltYellow":
                    temp = new StringBuilder();
                    temp.Append("Light");
                    temp.Append(val.Substring(2));
                    return Color.FromName(temp.ToString());
                case "medAquamarine":
                case "medBlue":
                case "medOrchid":
                case "medPurple":
                case "medSeaGreen":
                case "medSlateBlue":
                case "medSpringGreen":
                case "medTurquoise":
                case "medVioletRed":
                    temp = new StringBuilder();
                    temp.Append("Medium");
                    // The med prefix has three letters, hence Substring(3): medSeaGreen gives
                    // SeaGreen, which becomes MediumSeaGreen.
                    temp.Append(val.Substring(3));
                    return Color.FromName(temp.ToString());
                default:
                    // Color.FromName raises no exception for an unknown name, so a misspelt preset
                    // still produces a Color value here.
                    return Color.FromName(val);
            }
        }

        /// <summary>
        /// Reads the style lists in dependency order. Fonts, fills and borders come first.
        /// cellStyleXfs must come before cellXfs, because ReadXF looks up the master record named
        /// by xfId in cellStyleXfs. Each of the five sections must be present, or the indexer
        /// returns null and the read call fails.
        /// </summary>
        private void LoadStyles(Stream stream, XLSWorkBook result)
        {
            XmlDocument xml = new XmlDocument();
            xml.XmlResolver = null;
            xml.Load(stream);
            XmlNode node = xml["styleSheet"]["fonts"];
            ReadFonts(node);
            node = xml["styleSheet"]["fills"];
            ReadFills(node);
            node = xml["styleSheet"]["borders"];
            ReadBorders(node);
            node = xml["styleSheet"]["cellStyleXfs"];
            ReadXFs(node, cellStyleXfs);
            node = xml["styleSheet"]["cellXfs"];
            ReadXFs(node, cellXfs);
        }

        /// <summary>
        /// Returns one string per si element in the whole part, in document order, so the list
        /// index matches the value stored in "s" cells. Rich text runs are joined without
        /// separators: runs "Hello " and "World" give "Hello World".
        /// </summary>
        private static ArrayList LoadSharedStrings(Stream stream)
        {
            ArrayList result = new ArrayList();
            XmlDocument xml = new XmlDocument();
            xml.XmlResolver = null;
            xml.Load(stream);
            // GetElementsByTagName matches by qualified name, so si elements written with a
            // namespace prefix would not be found.
            XmlNodeList strings = xml.GetElementsByTagName("si");
            foreach(XmlNode n in strings)
            {
                StringBuilder stringContent = new StringBuilder();
                foreach (XmlNode c in n.ChildNodes)
                {
                    if (c.Name == "t")
                    {
                        // Plain text item: its whole inner text is taken as the string.
                        stringContent.Append(c.InnerText);
                    }
                    // Что-то типа поддержки текста смешанных стилей
                    if (c.Name == "r")
                    {
                        stringContent.Append(c.InnerText);
                    }
                }
                result.Add(stringContent.ToString());
            }
            return result;
        }

        /// <summary>
        /// Visits every row element in the sheet part and hands each c child to ReadCell. Other
        /// children of a row are skipped, and rows with no cells write nothing.
        /// </summary>
        private void LoadWorksheet(Stream stream, ArrayList strings, Worksheet result)
        {
            XmlDocument xml = new XmlDocument();
            xml.XmlResolver = null;
            xml.Load(stream);
            XmlNodeList rec = xml.GetElementsByTagName("row");
            foreach (XmlNode r in rec)
            {
                foreach (XmlNode c in r.ChildNodes)
                {
                    if (c.Name == "c")
                    {
                        ReadCell(c, result);
                    }
                }
            }
        }

        /// <summary>
        /// Writes one cell's value into the worksheet at the reference given by its r attribute
        /// (for example "B7"). If there are several v children, the last one wins. Formula elements
        /// are not read, so a formula cell gets only its cached result. A cell with no v, or with
        /// an empty v, is left unset; this covers inline string cells, whose text sits in an is
        /// element and not in v.
        /// </summary>
        private void ReadCell(XmlNode cellNode, Worksheet cellSheet)
        {
            string value = "";
            string iindex = cellNode.Attributes["r"].Value;
            foreach (XmlNode n in cellNode.ChildNodes)
            {
                // Узел v содержит значение ячейки
                switch (n.Name)
                {
                    case "v":
                        value = n.InnerText;
                        break;
                }
            }
            if (value != "")
            {
                if (cellNode.Attributes["t"] != null)
                {
                    switch (cellNode.Attributes["t"].Value)
                    {
                        case "e":
                            // Error cells hold their error text in v (for example "#DIV/0!");
                            // TextToFormulaError turns that text into the library's error value.
                            cellSheet.Cell(iindex).Value = FormulaErrors.ErrorCodes.TextToFormulaError(value);
                            break;
                        case "s":
                            // v holds an index into sharedStrings, so v = "3" stores the fourth
                            // shared string. An index past the end of the list throws
                            // ArgumentOutOfRangeException.
                            cellSheet.Cell(iindex).Value = sharedStrings[int.Parse(value)];
                            break;
                        case "str":
                        case "d":
                            // Text result of a formula, or a date written as text, held in the
                            // cell itself.
                            cellSheet.Cell(iindex).Value = value;
                            break;
                        default:
                            // Every other type, including "n" and "b", is stored as a number.
                            // Booleans therefore become 1.0 or 0.0. The en-US number format makes
                            // "1.5" parse the same way whatever the current culture is.
                            cellSheet.Cell(iindex).Value = double.Parse(value, new System.Globalization.CultureInfo("en-US").NumberFormat);
                            break;
                    }
                }
                else
                {
                    // With no t attribute the cell defaults to a number, parsed with the same
                    // fixed en-US format.
                    cellSheet.Cell(iindex).Value = double.Parse(value, new System.Globalization.CultureInfo("en-US").NumberFormat);
                }
            }
        }

        /// <summary>
        /// Decides the kind of colour from the name of the first attribute only, and looks for a
        /// tint only in the second attribute, so attribute order matters. "auto" returns
        /// Color.Empty, which callers replace with their own default. A node with no attributes, or
        /// an unknown first attribute, returns white.
        /// </summary>
        private Color ReadColor(XmlNode colorNode)
        {
            if (colorNode.Attributes.Count > 0)
            {
                Color result;
                double tint;
                switch (colorNode.Attributes[0].Name)
                {
                    case "auto":
                        return Color.Empty;
                    case "rgb":
                        // The value is read as a 32-bit ARGB number: FFFF0000 gives opaque red. A
                        // six-digit value has zero alpha here, because no alpha is added on this
                        // path.
                        result = Color.FromArgb(int.Parse(colorNode.Attributes[0].Value, System.Globalization.NumberStyles.HexNumber));
                        break;
                    case "indexed":
                        // An indexed colour is looked up in the XLS palette by its number.
                        result = XLSPallette.Colour(ushort.Parse(colorNode.Attributes[0].Value));
                        break;
                    case "theme":
                        // The theme index is a position in colorScheme, with 0/1 and 2/3 swapped
                        // (light before dark), so the theme must already be loaded.
                        int themeIndex = ushort.Parse(colorNode.Attributes[0].Value);
                        // XOR with 1 swaps neighbouring indexes below 4: 0 becomes 1, 1 becomes 0,
                        // 2 becomes 3 and 3 becomes 2. Indexes from 4 upward are used unchanged.
                        if (themeIndex < 4) themeIndex ^= 1;
                        result = colorScheme[themeIndex].color;
                        break;
                    default:
                        return Color.White;
                }
                if (colorNode.Attributes.Count > 1 && colorNode.Attributes[1].Name == "tint")
                {
                    tint = double.Parse(colorNode.Attributes[1].Value, new System.Globalization.CultureInfo("en-US").NumberFormat);
                    // Only the first-attribute kinds rgb, indexed and theme reach this point,
                    // because auto and unknown kinds return earlier without any tint.
                    return ApplyTint(result, tint);
                }
                return result;
            }
            return Color.White;
        }

        private static float ReadFloatValue(XmlNode attrNode)
        {
            // Parsed with the current culture, unlike the en-US parsing used for cell values and
            // tints.
            return float.Parse(attrNode.Attributes["val"].Value);
        }

        private static byte ReadByteValue(XmlNode attrNode)
        {
            // byte.Parse throws OverflowException for values above 255 or below zero.
            return byte.Parse(attrNode.Attributes["val"].Value);
        }

        private static string ReadStringValue(XmlNode attrNode)
        {
            return attrNode.Attributes["val"].Value;
        }

        /// <summary>
        /// Reads the underline kind of a font. A u element without val means a single underline,
        /// while an unknown val value throws.
        /// </summary>
        private static FontUnderlineStyle ReadUnderline(XmlNode underlineNode)
        {
            XmlAttribute at = underlineNode.Attributes["val"];
            if(at != null)
            {
                switch (at.Value)
                {
                    case "double":
                        return FontUnderlineStyle.Double;
                    case "doubleAccounting":
                        return FontUnderlineStyle.DoubleAccounting;
                    case "none":
                        return FontUnderlineStyle.None;
                    case "single":
                        return FontUnderlineStyle.Single;
                    case "singleAccounting":
                        return FontUnderlineStyle.SingleAccounting;
                    default:
                        throw new OpenXMLParserException("Wrong value of underline attribute");
                }
            }
            return FontUnderlineStyle.Single;
        }

        /// <summary>
        /// Maps the vertAlign value to the XLS escapement: baseline means none, and subscript and
        /// superscript map directly. Any other value throws OpenXMLParserException.
        /// </summary>
        private static FontEscapementType ReadEscapement(XmlNode vertAlignNode)
        {
            string a = vertAlignNode.Attributes["val"].Value;
            if (a != null)
            {
                switch (a)
                {
                    case "baseline":
                        return FontEscapementType.None;
                    case "subscript":
                        return FontEscapementType.Subscript;
                    case "superscript":
                        return FontEscapementType.Superscript;
                    default:
                        throw new OpenXMLParserException("Wrong value of escapement (vertical align) attribute");
                }
            }
            throw new OpenXMLParserException("Attribute \"val\" not found");
        }

        /// <summary>
        /// Starts from the defaults Arial, size 10, black, charset 1 and regular style, then
        /// overrides them from the font's child elements. Bold, italic and strike are turned on
        /// when their element is present at all, without reading its val. Children not listed here
        /// are ignored.
        /// </summary>
        private BiffFont ReadFont(XmlNode fontNode)
        {
            float size = 10;
            Color color = Color.Black;
            string name = "Arial";
            byte charset = 1;
            System.Drawing.FontStyle style = System.Drawing.FontStyle.Regular;
            FontUnderlineStyle underline = FontUnderlineStyle.None;
            FontEscapementType escapement = FontEscapementType.None;
            foreach (XmlNode n in fontNode.ChildNodes)
            {
                switch (n.Name)
                {
                    case "b":
                        style |= System.Drawing.FontStyle.Bold;
                        break;
                    case "i":
                        style |= System.Drawing.FontStyle.Italic;
                        break;
                    case "strike":
                        // И в XML-файле и в библиотеке XLS ситуация повторяется 1:1
                        style |= System.Drawing.FontStyle.Strikeout;
                        break;
                    case "u":
                        // ReadUnderline treats a bare u element as a single underline, so presence
                        // alone underlines the text.
                        underline = ReadUnderline(n);
                        break;
                    case "color":
                        // ReadColor can return Color.Empty for an automatic colour; that is
                        // resolved after the loop.
                        color = ReadColor(n);
                        break;
                    case "name":
                        name = ReadStringValue(n);
                        break;
                    case "sz":
                        size = ReadFloatValue(n);
                        break;
                    case "vertAlign":
                        escapement = ReadEscapement(n);
                        break;
                    case "charset":
                        // "Scheme" - XLS-спецификаций нет соответствующего тега для scheme,
                        // поэтому нам для этого значения нет в XLS-шрифте своего поля.
                        charset = ReadByteValue(n);
                        break;
                }
            }

            // An automatic font colour becomes the system window text colour, so it follows the
            // desktop settings rather than staying black.
            if (color == Color.Empty)
            {
                return new BiffFont(name, size, style, SystemColors.WindowText, escapement, underline, charset);
            }
            return new BiffFont(name, size, style, color, escapement, underline, charset);
        }

        /// <summary>
        /// Appends one BiffFont per font child, in document order, so list positions match the
        /// fontId values in xf records.
        /// </summary>
        public void ReadFonts(XmlNode fontsNode)
        {
            foreach (XmlNode n in fontsNode.ChildNodes)
            {
                if (n.Name == "font")
                {
                    fonts.Add(ReadFont(n));
                }
            }
        }

        /// <summary>
        /// Background defaults to the window colour and foreground to window text; an automatic
        /// colour child keeps the default. The patternType attribute must be present, and a value
        /// not in the table throws OpenXMLParserException.
        /// </summary>
        private patternFill ReadPatternFill(XmlNode patternFillNode)
        {
            Color bgColor = SystemColors.Window;
            Color fgColor = SystemColors.WindowText;
            PatternStyle pattern = PatternStyle.None;
            Color temp;

            foreach (XmlNode n in patternFillNode.ChildNodes)
            {
                switch (n.Name)
                {
                    case "bgColor":
                        temp = ReadColor(n);
                        // Empty marks an automatic colour from ReadColor, and in that case the
                        // default chosen above stays.
                        if (temp != Color.Empty) bgColor = temp;
                        break;
                    case "fgColor":
                        temp = ReadColor(n);
                        if (temp != Color.Empty) fgColor = temp;
                        break;
                    default:
                        break;
                }
            }

            // Reading Value assumes patternType is present; a patternFill without it fails before
            // the switch is reached.
            switch (patternFillNode.Attributes["patternType"].Value)
            {
                case "darkDown":
                    pattern = PatternStyle.Down;
                    break;
                case "darkGray":
                    pattern = PatternStyle.Gray75;
                    break;
                case "darkGrid":
                    // И в XML-файле и в библиотеке XLS ситуация повторяется 1:1
                    pattern = PatternStyle.Checked;
                    break;
                case "darkHorizontal":
                    pattern = PatternStyle.Horizontal;
                    break;
                case "darkTrellis":
                    pattern = PatternStyle.ThickChecked;
                    break;
                case "darkUp":
                    pattern = PatternStyle.Up;
                    break;
                case "darkVertical":
                    pattern = PatternStyle.Vertical;
                    break;
                case "gray0625":
                    pattern = PatternStyle.Gray8;
                    break;
                case "gray125":
                    pattern = PatternStyle.Gray16;
                    break;
                case "lightDown":
                    pattern = PatternStyle.LightDown;
                    break;
                case "lightGray":
                    pattern = PatternStyle.Gray25;
                    break;
                case "lightGrid":
                    pattern = PatternStyle.Grid;
                    break;
                case "lightHorizontal":
                    pattern = PatternStyle.LightHorizontal;
                    break;
                case "lightTrellis":
                    pattern = PatternStyle.SemiGray75;
                    break;
                case "lightUp":
                    pattern = PatternStyle.LightUp;
                    break;
                case "lightVertical":
                    pattern = PatternStyle.LightVertical;
                    break;
                case "mediumGray":
                    pattern = PatternStyle.Gray50;
                    break;
                case "none":
                    pattern = PatternStyle.None;
                    break;
                case "solid":
                    pattern = PatternStyle.Solid;
                    break;
                default:
                    throw new OpenXMLParserException("Wrong value of Pattern Type attribute");
            }
            return new patternFill(bgColor, fgColor, pattern);
        }

        /// <summary>
        /// Only patternFill children are read, and if there are several the last one wins. A fill
        /// with no patternFill, such as a gradient fill, keeps a default patternFill object.
        /// </summary>
        private Fill ReadFill(XmlNode fillNode)
        {
            patternFill pattern = new patternFill();
            foreach (XmlNode n in fillNode.ChildNodes)
            {
                switch (n.Name)
                {
                    case "patternFill":
                        pattern = ReadPatternFill(n);
                        break;
                    default:
                        break;
                }
            }
            return new Fill(pattern);
        }

        /// <summary>
        /// Appends one Fill per fill child, in document order, so positions match fillId in xf
        /// records.
        /// </summary>
        private void ReadFills(XmlNode fillsNode)
        {
            foreach (XmlNode n in fillsNode.ChildNodes)
            {
                if (n.Name == "fill")
                {
                    fills.Add(ReadFill(n));
                }
            }
        }

        /// <summary>
        /// Reads one border side. Only the first child is checked for a colour, and an automatic
        /// colour keeps window text. A missing or unknown style attribute leaves the line as None.
        /// </summary>
        private BorderStyle ReadBorderLine(XmlNode lineNode)
        {
            Color color = SystemColors.WindowText;
            LineStyle style = LineStyle.None;
            Color temp;
            if (lineNode.FirstChild != null)
            {
                if (lineNode.FirstChild.Name == "color")
                {
                    temp = ReadColor(lineNode.FirstChild);
                    if (temp != Color.Empty) color = temp;
                }
            }
            XmlAttribute at = lineNode.Attributes["style"];
            if (at != null)
            {
                switch (at.Value)
                {
                    case "dashDot":
                        style = LineStyle.ThinDashDotted;
                        break;
                    case "dashDotDot":
                        style = LineStyle.ThinDashDotDoted;
                        break;
                    case "dashed":
                        style = LineStyle.Dashed;
                        break;
                    case "dotted":
                        style = LineStyle.Dotted;
                        break;
                    case "double":
                        style = LineStyle.Double;
                        break;
                    case "hair":
                        style = LineStyle.Hair;
                        break;
                    case "medium":
                        style = LineStyle.Medium;
                        break;
                    case "mediumDashDot":
                        style = LineStyle.MediumDashDotted;
                        break;
                    case "mediumDashDotDot":
                        style = LineStyle.MediumDashDotDotted;
                        break;
                    case "mediumDashed":
                        style = LineStyle.MediumDashed;
                        break;
                    case "none":
                        style = LineStyle.None;
                        break;
                    case "slantDashDot":
                        style = LineStyle.SlantedMediumDashDotted;
                        break;
                    case "thick":
                        style = LineStyle.Thick;
                        break;
                    case "thin":
                        style = LineStyle.Thin;
                        break;
                    default:
                        break;
                }
            }
            return new BorderStyle(color, style);
        }

        /// <summary>
        /// Builds a Border from the diagonal flags and the side elements. Only the exact string "1"
        /// turns a diagonal flag on, so "true" is read as false here, unlike ReadBoolean. Sides
        /// that are absent keep whatever value Border's constructor gives them.
        /// </summary>
        private Border ReadBorder(XmlNode borderNode)
        {
            Border result = new Border();
            foreach (XmlAttribute at in borderNode.Attributes)
            {
                switch (at.Name)
                {
                    case "diagonalDown":
                        result.diagonalDown = at.Value == "1";
                        break;
                    case "diagonalUp":
                        result.diagonalUp = at.Value == "1";
                        break;
                    default:
                        break;
                }
            }
            foreach (XmlNode n in borderNode.ChildNodes)
            {
                switch (n.Name)
                {
                    case "bottom":
                        result.bottom = ReadBorderLine(n);
                        break;
                    case "diagonal":
                        result.diagonal = ReadBorderLine(n);
                        break;
                    case "horizontal":
                        result.horizontal = ReadBorderLine(n);
                        break;
                    case "left":
                        result.left = ReadBorderLine(n);
                        break;
                    case "right":
                        result.right = ReadBorderLine(n);
                        break;
                    case "top":
                        result.top = ReadBorderLine(n);
                        break;
                    case "vertical":
                        result.vertical = ReadBorderLine(n);
                        break;
                    default:
                        break;
                }
            }
            return result;
        }

        /// <summary>
        /// Appends one Border per border child, in document order, so positions match borderId in
        /// xf records.
        /// </summary>
        private void ReadBorders(XmlNode bordersNode)
        {
            foreach (XmlNode n in bordersNode.ChildNodes)
            {
                if (n.Name == "border")
                {
                    borders.Add(ReadBorder(n));
                }
            }
        }

        /// <summary>
        /// Builds a FormatRec from a numFmt element's numFmtId and formatCode. An id that is not a
        /// number, or is above 65535, throws from ushort.Parse.
        /// </summary>
        private static FormatRec ReadNumberFormat(XmlNode fmtNode)
        {
            ushort id = 0;
            string attr = fmtNode.Attributes["numFmtId"].Value;
            if (attr != null)
            {
                id = ushort.Parse(attr);
            }
            else
            {
                throw new OpenXMLParserException("Attribute \"numFmtId\" not found");
            }
            string code = fmtNode.Attributes["formatCode"].Value;
            if (code == null)
            {
                throw new OpenXMLParserException("Attribute \"formatCode\" not found");
            }
            return new FormatRec(id, code);
        }

        /// <summary>
        /// Registers each numFmt child with the workbook's record set, in document order.
        /// </summary>
        private void ReadNumberFormats(XmlNode numFmts, XLSWorkBook wbook)
        {
            foreach (XmlNode n in numFmts.ChildNodes)
            {
                if (n.Name == "numFmt")
                {
                    wbook.recordSet.SetFormat(ReadNumberFormat(n));
                }
            }
        }

        /// <summary>
        /// Copies each alignment attribute into a new Alignment. Values not in a table leave that
        /// field at its constructor default. indent and textRotation are parsed as bytes, so values
        /// above 255 throw OverflowException.
        /// </summary>
        private static Alignment ReadAlignment(XmlNode AlignmentNode)
        {
            Alignment res = new Alignment();
            foreach (XmlAttribute at in AlignmentNode.Attributes)
            {
                switch (at.Name)
                {
                    case "horizontal":
                    switch (at.Value)
                        {
                            case "center":
                                res.horizontal = AlignmentHorizontal.Centered;
                                break;
                            case "centerContinuous":
                                res.horizontal = AlignmentHorizontal.CentredSelect;
                                break;
                            case "distributed":
                                res.horizontal = AlignmentHorizontal.Distributed;
                                break;
                            case "fill":
                                res.horizontal = AlignmentHorizontal.Filled;
                                break;
                            case "general":
                                res.horizontal = AlignmentHorizontal.General;
                                break;
                            case "justify":
                                res.horizontal = AlignmentHorizontal.Justified;
                                break;
                            case "left":
                                res.horizontal = AlignmentHorizontal.Left;
                                break;
                            case "right":
                                res.horizontal = AlignmentHorizontal.Right;
                                break;
                            default:
                                break;
                        }
                        break;
                    case "indent":
                        res.indent = byte.Parse(at.Value);
                        break;
                    case "readingOrder":
                    // readingOrder is numeric: 0 means take the direction from the content, 1
                    // means left to right and 2 means right to left.
                    switch (at.Value)
                        {
                            case "0":
                                res.readingOrder = ReadingOrder.Context;
                                break;
                            case "1":
                                res.readingOrder = ReadingOrder.LeftToRight;
                                break;
                            case "2":
                                res.readingOrder = ReadingOrder.RightToLeft;
                                break;
                            default:
                                break;
                        }
                        break;
                    case "shrinkToFit":
                        res.shrinkToFit = at.Value == "1";
                        break;
                    case "textRotation":
                        res.textRotation = byte.Parse(at.Value);
                        break;
                    case "vertical":
                        switch (at.Value)
                        {
                            case "bottom":
                                res.vertical = AlignmentVertical.Bottom;
                                break;
                            case "center":
                                res.vertical = AlignmentVertical.Centered;
                                break;
                            case "distributed":
                                res.vertical = AlignmentVertical.Distributed;
                                break;
                            case "justify":
                                res.vertical = AlignmentVertical.Justified;
                                break;
                            case "top":
                                res.vertical = AlignmentVertical.Top;
                                break;
                            default:
                                break;
                        }
                        break;
                    case "wrapText":
                        res.wrapText = at.Value == "1";
                        break;
                    default:
                        break;
                }
            }
            return res;
        }

        /// <summary>
        /// An xsd:boolean attribute: "1" or "true" (as other writers put it) is true.
        /// </summary>
        private static bool ReadBoolean(string value)
        {
            return value == "1" || value == "true";
        }

        /// <summary>
        /// Starts from the Protection constructor's defaults and overrides only the hidden and
        /// locked attributes that are present.
        /// </summary>
        private static Protection ReadProtection(XmlNode protectionNode)
        {
            Protection result = new Protection();
            foreach (XmlAttribute at in protectionNode.Attributes)
            {
                switch (at.Name)
                {
                    case "hidden":
                        result.hidden = ReadBoolean(at.Value);
                        break;
                    case "locked":
                        result.locked = ReadBoolean(at.Value);
                        break;
                    default:
                        break;
                }
            }
            return result;
        }
     
        /// <summary>
        /// Builds one xf record. It first copies the master record named by xfId, if that index
        /// already exists in cellStyleXfs; otherwise it starts from XF(true). Child alignment and
        /// protection elements then replace the inherited objects as a whole, and attributes
        /// overwrite single fields.
        /// </summary>
        private XF ReadXF(XmlNode xfNode)
        {
            XF result;
            XmlAttribute xfId = xfNode.Attributes["xfId"];
            if (xfId != null)
            {
                ushort index = ushort.Parse(xfId.Value);
                // The bound is checked against the list as it is so far. While cellStyleXfs itself
                // is being read, an xfId that points at its own or a later position falls back to
                // XF(true).
                if (index < cellStyleXfs.Count)
                {
                    // For example, with two master records loaded, xfId="1" copies cellStyleXfs[1]
                    // and records 1 as the parent index.
                    result = new XF(cellStyleXfs[index], index);
                }
                else
                {
                    result = new XF(true);
                }
            }
            else
            {
                result = new XF(true);
            }
            foreach (XmlNode n in xfNode.ChildNodes)
            {
                switch (n.Name)
                {
                    case "alignment":
                        result.alignment = ReadAlignment(n);
                        break;
                    case "protection":
                        result.protection = ReadProtection(n);
                        break;
                    default:
                        break;
                }
            }
            // Attributes are applied after the child elements. They touch different fields, so
            // neither pass overwrites the other's result.
            foreach (XmlAttribute at in xfNode.Attributes)
            {
                switch (at.Name)
                {
                    case "applyAlignment":
                        result.applyAlignment = ReadBoolean(at.Value);
                        break;
                    case "applyBorder":
                        result.applyBorder = ReadBoolean(at.Value);
                        break;
                    case "applyFill":
                        result.applyFill = ReadBoolean(at.Value);
                        break;
                    case "applyFont":
                        result.applyFont = ReadBoolean(at.Value);
                        break;
                    case "applyNumberFormat":
                        result.applyNumberFormat = ReadBoolean(at.Value);
                        break;
                    case "applyProtection":
                        result.applyProtection = ReadBoolean(at.Value);
                        break;
                    case "borderId":
                        // The ids are parsed as ushort and are not checked against the lists here.
                        // They are used as list indexes only later, in CreateExtendedFormat and
                        // GetFont.
                        result.borderId = ushort.Parse(at.Value);
                        break;
                    case "fillId":
                        result.fillId = ushort.Parse(at.Value);
                        break;
                    case "fontId":
                        result.fontId = ushort.Parse(at.Value);
                        break;
                    case "numFmtId":
                        result.numFmtId = ushort.Parse(at.Value);
                        break;
                    case "pivotButton":
                        result.pivotButton = ReadBoolean(at.Value);
                        break;
                    case "quotePrefix":
                        result.quotePrefix = ReadBoolean(at.Value);
                        break;
                    default:
                        break;
                }
            }
            return result;
        }

        /// <summary>
        /// Appends one XF per xf child, in document order, to the given list. For cellXfs a
        /// position in that list is the style index a cell refers to.
        /// </summary>
        private void ReadXFs(XmlNode RecordNode, List<XF> records)
        {
            foreach (XmlNode n in RecordNode.ChildNodes)
            {
                if (n.Name == "xf")
                {
                    records.Add(ReadXF(n));
                }
            }
        }

        /// <summary>
        /// Turns the cell xf at the given position into an XLS ExtendedFormat. Alignment and
        /// protection are always copied. Border and fill data are copied only when the matching
        /// apply flag is set, so an xf with applyBorder="0" keeps the library's default borders.
        /// </summary>
        private ExtendedFormat CreateExtendedFormat(ushort index)
        {
            ExtendedFormat result = new ExtendedFormat(XF_TYPE_PROT.XF_CELL);
            // An index past the end of cellXfs throws ArgumentOutOfRangeException from the List
            // indexer.
            XF temp = cellXfs[index];
            result.LockedCell = temp.protection.locked;
            result.HiddenFormula = temp.protection.hidden;
            // Ячейка. Выравнивание слева/по центру/справа
            result.HorAlignment = temp.alignment.horizontal;
            // По вертикали: сверху, центр и т.д.
            result.VertAlignment = temp.alignment.vertical;
            // Перенос по словам - вкл/выкл
            result.TextWrap = temp.alignment.wrapText;
            // Угол поворота
            result.Rotation = temp.alignment.textRotation;
            // Отступ текста на N позиций
            result.Indent = temp.alignment.indent;
            // Уменьшить размер символов, чтобы текст не выходил за границу ячейки
            result.Shrink = temp.alignment.shrinkToFit;
            // Направление текста: по контексту/слева направо/справа налево
            result.ReadingOrder = temp.alignment.readingOrder;

            if (temp.applyBorder)
            {
                // Границы. Тип границы:
                result.LeftBorderStyle = borders[(int)temp.borderId].left.style;
                result.RightBorderStyle = borders[(int)temp.borderId].right.style;
                result.TopBorderStyle = borders[(int)temp.borderId].top.style;
                result.BottomBorderStyle = borders[(int)temp.borderId].bottom.style;
                // Границы. Цвет границы:
                result.LeftBorderColor = borders[(int)temp.borderId].left.color;
                result.RightBorderColor = borders[(int)temp.borderId].right.color;
                result.TopBorderColor = borders[(int)temp.borderId].top.color;
                result.BottomBorderColor = borders[(int)temp.borderId].bottom.color;
                result.DiagonalBorderStyle = borders[(int)temp.borderId].diagonal.style;
                result.DiagonalBorderColor = borders[(int)temp.borderId].diagonal.color;
                result.IsDiagonalDownLine = borders[(int)temp.borderId].diagonalDown;
                result.IsDiagonalUpLine = borders[(int)temp.borderId].diagonalUp;
            }
            if (temp.applyFill)
            {
                // fillId points into fills in document order. The pattern, background and
                // foreground come from the fill's patternFill, or from its default if it had none.
                result.FillPattern = fills[(int)temp.fillId].pattern.patternType;
                // Ячейка
                result.PatternBackgroundColor = fills[(int)temp.fillId].pattern.bgColor;
                result.PatternForeColor = fills[(int)temp.fillId].pattern.fgColor;
            }
            return result;
        }

        /// <summary>
        /// Follows two indexes: the cell xf at xfId gives a fontId, and that fontId gives the
        /// position in fonts.
        /// </summary>
        private BiffFont GetFont(ushort xfId)
        {
            return fonts[(int)cellXfs[xfId].fontId];
        }

        /// <summary>
        /// Converts HSL to RGB. Hue is in 1/6000 degree, so 720000 means 120 degrees. Saturation
        /// and luminance are in 1/100000, so 50000 means 0.5. Channels are truncated, not rounded,
        /// and the result is always opaque.
        /// </summary>
        private static Color HslToRgb(uint hue, uint sat, uint lum)
        {
            // Алгоритм преобразования из HSL в RBG взят из http://d3.ru/go/2tz

            if (lum == 0)
            {
                // A luminance of zero is black whatever the hue and saturation.
                return Color.Black;
            }

            double h = hue / 6000d / 360d;
            double s = sat / 100000d;
            double l = lum / 100000d;

            if (sat == 0)
            {
                // Zero saturation gives a grey of 255 times the luminance, truncated: l = 0.5
                // gives (127, 127, 127).
                return Color.FromArgb((int)(255 * l), (int)(255 * l), (int)(255 * l));
            }

            double[] rgbf = new double[3];
            // Each channel gets its own hue offset: red is ahead by a third of a turn, green is
            // unchanged and blue is behind by a third. For pure red (h = 0) the offsets are 1/3, 0
            // and -1/3.
            double[] rgbf2 = new double[] { h + 1.0d / 3.0d, h, h - 1.0d / 3.0d };
            
            // tmp1 is the top of the channel range and tmp2 the bottom. For s = 1 and l = 0.5,
            // tmp1 = 0.5 × 2 = 1 and tmp2 = 2 × 0.5 - 1 = 0.
            double tmp1 = l < 0.5 ? l * (1.0 + s) : l + s - l * s;
            double tmp2 = 2.0 * l - tmp1;

            for (int i = 0; i < 3; i++)
            {
                if (rgbf2[i] < 0)
                {
                    // Offsets are wrapped into 0..1, so blue's -1/3 for pure red becomes 2/3.
                    rgbf2[i] += 1.0;
                }
                if (rgbf2[i] > 1)
                {
                    rgbf2[i] -= 1.0;
                }
                // Four segments set each channel: a rise when t < 1/6, the top value when t < 1/2,
                // a fall when t < 2/3, and the bottom value otherwise. For pure red, red has t =
                // 1/3 and gets tmp1 = 1, green has t = 0 and gets 0, and blue has t = 2/3 and gets
                // tmp2 = 0, so the result is (255, 0, 0).
                if (6.0 * rgbf2[i] < 1)
                {
                    rgbf[i] = tmp2 + (tmp1 - tmp2) * rgbf2[i] * 6.0;
                }
                else
                {
                    if (2.0 * rgbf2[i] < 1)
                    {
                        rgbf[i] = tmp1;
                    }
                    else
                    {
                        if (3.0 * rgbf2[i] < 2)
                        {
                            rgbf[i] = tmp2 + (tmp1 - tmp2) * (2.0 / 3.0 - rgbf2[i]) * 6;
                        }
                        else
                        {
                            rgbf[i] = tmp2;
                        }
                    }
                }
            }
            double r = rgbf[0];
            double g = rgbf[1];
            double b = rgbf[2];
            return Color.FromArgb((int)(255d * r), (int)(255d * g), (int)(255d * b));
        }

        /// <summary>
        /// Converts an RGB colour to hue in degrees (0 to 360) and saturation and luminance from 0
        /// to 1, ignoring alpha. For (255, 0, 0): max = 1, min = 0, chroma = 1, lum = 0.5, sat =
        /// 0.5 / 0.5 = 1, and hue = 0.
        /// </summary>
        private static void RgbToHsl(Color a_color, out double hue, out double sat, out double lum)
        {
            // Алгоритм преобразования из RGB в HSL взят из http://en.wikipedia.org/wiki/HSL_and_HSV#From_RGB

            double r = a_color.R / 255d;
            double g = a_color.G / 255d;
            double b = a_color.B / 255d;
            double max = Math.Max(r, Math.Max(g, b));
            double min = Math.Min(r, Math.Min(g, b));
            double chroma = max - min;

            lum = (max + min) / 2;

            // Насыщенность:
            if (max == min)
            {
                // For a grey, max equals min and the chroma is zero, so saturation and hue are set
                // to zero rather than divided by zero.
                sat = 0;
            }
            else
            {
                if (lum > 0.5)
                {
                    // For lighter colours saturation is divided by the distance to white: max = 1,
                    // min = 0.6 gives lum 0.8 and sat 0.4 / 0.4 = 1.
                    sat = chroma / (2.0 - 2.0 * lum);
                }
                else
                {
                    sat = (chroma/2.0)/lum;
                }
            }
            //  Оттенок:
            if (max == min)
            {
                hue = 0;
            }
            else if (max == g)
            {
                hue = 60d * (b - r) / chroma + 120d;
            }
            else if (max == b)
            {
                hue = 60d * (r - g) / chroma + 240d;
            }
            else if (b > g)
            {
                // When red is the maximum and blue is above green, the raw hue would be negative,
                // so 360 is added: (255, 0, 128) gives about 330 degrees.
                hue = 60d * (g - b) / chroma + 360d;
            }
            else
            {
                hue = 60d * (g - b) / chroma;
            }
            // Сдвинуть оттенок в естественные рамки (0..360 градусов)
            if (hue < 0d)
            {
                hue = hue + 360d;
            }
        }

        /// <summary>
        /// Функция "затемняет" или "осветляет" цвет в зависимости от значения tint (если tint отрицательный, цвет затемняется). 
        /// Комментарий из спецификации.
        /// </summary>
        /// <param name="a_color">The color to darken or lighten</param>
        /// <param name="tint">Negative values darken the color, positive values lighten it</param>
        private static Color ApplyTint(Color a_color, double tint)
        {
            // Алгоритм преобразования из RGB в HSL взят из http://en.wikipedia.org/wiki/HSL_and_HSV#From_RGB в разработанной реализации

            double hue, sat, lum;
            // Рассчитать тон (в градусах), насыщенность и яркость цвета
            RgbToHsl(a_color, out hue, out sat, out lum);

            // Далее используем формулы из спецификации:
            if (tint < 0)
            {
                // Darkening scales the luminance down: lum 0.5 with tint -0.25 gives 0.375.
                lum = lum * (1 + tint);
            }
            else
            {
                // Lightening moves the luminance toward 1: lum 0.5 with tint 0.4 gives 0.5 × 0.6 +
                // 0.4 = 0.7.
                lum = lum * (1 - tint) + tint;
            }
            // И наоборот - конвертируем из HSL в RGB
            return HslToRgb((uint)(hue * 6000), (uint)(sat * 100000), (uint)(lum * 100000));
        }

        /// <summary>
        /// Frees the same disk resources as Dispose. Both check that the folder and file exist
        /// first, so running both, one after the other, deletes nothing twice.
        /// </summary>
        ~XlsxWorkbookReader()
        {
            // Удаление папки, в которую распаковывается файл (не полная очистка, только
            // если что-то пошло не так).
            if (Directory.Exists(extractFolder))
            {
                // The recursive delete removes every extracted part along with the folder.
                Directory.Delete(extractFolder, true);
            }
            if (File.Exists(tempFile))
            {
                File.Delete(tempFile);
            }
        }

        /// <summary>
        /// Deletes the extraction folder and, for stream input, the temporary copy. After this
        /// ReadWorkbook can no longer find the extracted parts.
        /// </summary>
        public void Dispose()
        {
            // Удаление папки, в которую распаковывается файл
            if (Directory.Exists(extractFolder))
            {
                Directory.Delete(extractFolder, true);
            }
            if (File.Exists(tempFile))
            {
                File.Delete(tempFile);
            }
        }
    }
}
