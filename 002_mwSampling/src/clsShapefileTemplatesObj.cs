/*
 * Holds a data-entry dialog template for a shapefile: the dialog's caption, help text and width,
 * plus an ordered list of attribute field descriptors. A template is filled either by reading a
 * shapefile's attribute table and generating one descriptor per usable column, or by reading an
 * XML ".template" file. Both loaders call Initialize first, so any earlier template content is
 * discarded. SaveToTemplate writes the same XML layout back out through AddOptionsXML. The reader
 * relies on child elements sitting at fixed positions, so it depends on the writer's element
 * order.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Windows.Forms;
using System.Xml;
using MapWinGIS;
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;

namespace mwSampling
{
    /// <summary>
    /// Every load path ends by setting HasBeenLoaded, and the field list can be reordered with
    /// MoveFieldUp and MoveFieldDown.
    /// </summary>
    public class clsShapefileTemplate
    {
        /// <summary>
        /// Set from the opened shapefile's Filename when fields are generated from its attribute
        /// table; LoadFromTemplate leaves it empty.
        /// </summary>
        public string ShapefilePath;
        /// <summary>
        /// Set at the start of LoadFromTemplate, before the file is read, so it holds the path even
        /// when that load fails.
        /// </summary>
        public string TemplatePath;
        /// <summary>
        /// Becomes true only after a loader finishes; Initialize and every failed load leave it
        /// false.
        /// </summary>
        public bool HasBeenLoaded;

        public string DialogCaption;
        public string DialogHelpTitle;
        public string DialogHelpText;
        public bool DialogHelpPanelVisible;
        /// <summary>
        /// Defaults to 300 and is replaced only by a non-empty Dialog_Width value in a template
        /// file.
        /// </summary>
        public int DialogWidth;

        /// <summary>
        /// List order is the order in which fields are written to and read from the template file.
        /// </summary>
        public List<clsShapefileTemplateField> Fields;

        public clsShapefileTemplate()
        {
            ShapefilePath = "";
            TemplatePath = "";
            HasBeenLoaded = false;
            DialogCaption = "";
            DialogHelpTitle = "";
            DialogHelpText = "";
            DialogHelpPanelVisible = false;
            DialogWidth = 300;
            Fields = new List<clsShapefileTemplateField>();
        }

        /// <summary>
        /// Both LoadFromShapefileObject (generation branch) and LoadFromTemplate call this before
        /// filling the object.
        /// </summary>
        public void Initialize()
        {
            //This method resets all of the variables in the object
            //so that multiple templates can be loaded/created without recreating the object.
            HasBeenLoaded = false;
            ShapefilePath = "";
            TemplatePath = "";
            DialogCaption = "";
            DialogHelpTitle = "";
            DialogHelpText = "";
            DialogHelpPanelVisible = false;
            DialogWidth = 300;
            Fields.Clear();
        }

        /// <summary>
        /// Index must be at least 1 and less than Fields.Count, or Insert or the indexer throws.
        /// Example: [A,B,C] with Index 2 removes C and inserts it at 1, giving [A,C,B].
        /// </summary>
        public void MoveFieldUp(int Index)
        {
            clsShapefileTemplateField oField = Fields[Index];
            // The moved entry is a fresh copy, so any outside reference to the old object no
            // longer points into the list.
            clsShapefileTemplateField oDuplField = copyField(oField);

            //Delete the current entry and insert it above the previous entry.
            Fields.RemoveAt(Index);
            Fields.Insert(Index - 1, oDuplField);
        }

        /// <summary>
        /// Index must be less than Fields.Count - 1. Example: [A,B,C] with Index 0 removes A,
        /// leaving [B,C], then inserts at 1, giving [B,A,C].
        /// </summary>
        public void MoveFieldDown(int Index)
        {
            clsShapefileTemplateField oField = Fields[Index];
            clsShapefileTemplateField oDuplField = copyField(oField);
            //Delete the current entry and insert it below the next entry.
            Fields.RemoveAt(Index);
            Fields.Insert(Index + 1, oDuplField);
        }

        /// <summary>
        /// Copies every descriptor value one by one. The pick lists are copied into the new
        /// object's own lists rather than shared.
        /// </summary>
        private clsShapefileTemplateField copyField(clsShapefileTemplateField currField)
        {
            clsShapefileTemplateField oDuplField = new clsShapefileTemplateField();
            oDuplField.ShowField = currField.ShowField;
            oDuplField.ShapefileFieldName = currField.ShapefileFieldName;
            oDuplField.ShapefileFieldType = currField.ShapefileFieldType;
            oDuplField.Label = currField.Label;
            oDuplField.IsRequired = currField.IsRequired;
            oDuplField.IsReadOnly = currField.IsReadOnly;
            oDuplField.DefaultVal = currField.DefaultVal;
            oDuplField.MinVal = currField.MinVal;
            oDuplField.MaxVal = currField.MaxVal;
            // FixedValues and FixedText pair up by index. The loop counts FixedText and indexes
            // FixedValues with the same i.
            for (int i = 0; i <= currField.FixedText.Count - 1; i++)
            {
                oDuplField.FixedValues.Add(currField.FixedValues[i]);
                oDuplField.FixedText.Add(currField.FixedText[i]);
            }

            return oDuplField;
        }

        /// <summary>
        /// Opens the shapefile itself and closes it after reading. It returns false when the file
        /// is missing or cannot be opened, and always generates fields without looking for a
        /// template.
        /// </summary>
        public bool LoadFromShapefile(string ShapefilePath)
        {
            if (File.Exists(ShapefilePath))
            {
                MapWinGIS.Shapefile sf = new MapWinGIS.Shapefile();
                if (sf.Open(ShapefilePath, null))
                {
                    bool LoadRet = LoadFromShapefileObject(ref sf, false);
                    sf.Close();
                    return LoadRet;
                }
                else
                {
                    return false;
                }
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Uses a shapefile the caller already opened and does not close it, so the caller keeps
        /// ownership.
        /// </summary>
        [CLSCompliant(false)]
        public bool LoadFromShapefile(ref MapWinGIS.Shapefile sf)
        {
            return LoadFromShapefileObject(ref sf, false);
        }

        /// <summary>
        /// Same as the path overload, but passes UseTemplateIfExists through so an existing
        /// ".template" file beside the shapefile can take priority.
        /// </summary>
        [CLSCompliant(false)]
        public bool LoadFromShapefile(string ShapefilePath, bool UseTemplateIfExists)
        {
            if (File.Exists(ShapefilePath))
            {
                MapWinGIS.Shapefile sf = new MapWinGIS.Shapefile();
                if (sf.Open(ShapefilePath, null))
                {
                    bool LoadRet = LoadFromShapefileObject(ref sf, UseTemplateIfExists);
                    sf.Close();
                    return LoadRet;
                }
                else
                {
                    return false;
                }
            }
            else
            {
                return false;
            }
        }

        /// <summary>
        /// Caller-owned shapefile variant with the template option; the shapefile is left open.
        /// </summary>
        [CLSCompliant(false)]
        public bool LoadFromShapefile(ref MapWinGIS.Shapefile sf, bool UseTemplateIfExists)
        {
            return LoadFromShapefileObject(ref sf, UseTemplateIfExists);
        }

        /// <summary>
        /// With UseTemplateIfExists true, this tries the template file first. If the file is absent
        /// or fails to load, it calls itself once with false, so recursion goes at most one level
        /// deep.
        /// </summary>
        private bool LoadFromShapefileObject(ref MapWinGIS.Shapefile sf, bool UseTemplateIfExists)
        {
            //This was added to streamline loading templates and to ensure that if
            //the template file exists, we use it rather than auto-generating a view of the attributes.
            if (UseTemplateIfExists == true)
            {
                //Generate the template path
                string TemplateFileName = Path.GetFullPath(sf.Filename) + ".template";
                //First see if there is a .template file with the same path/name as the shapefile.              
                if (File.Exists(TemplateFileName) == true)
                {
                    //It exists!  We should load our template.
                    if ((LoadFromTemplate(TemplateFileName) == true))
                    {
                        return true;
                    }
                    else
                    {
                        // LoadFromTemplate has already reset the object at this point, so
                        // generation starts from a clean state.
                        return LoadFromShapefileObject(ref sf, false);
                    }
                }
                else
                {
                    //No template available - so create one.
                    return LoadFromShapefileObject(ref sf, false);
                }
            }
            else
            {
                //This function will load a Shape_Template object with the attributes
                //from a shapefile

                Initialize();
                // Generation branch: every fixed dialog text below is replaced each time, because
                // Initialize has just cleared them.
                ShapefilePath = sf.Filename;

                //Load the default template information
                DialogCaption = "Set Sample Point";
                DialogHelpTitle = "Set Sample Point";
                DialogHelpText = "This tool will allow you to set the attributes of the currently selected shapefile when adding a new sample point.";
                DialogHelpPanelVisible = false;
                DialogWidth = 300;

                //Now load up the fields
                MapWinGIS.Field fld = new MapWinGIS.Field();
                // A descriptor object is created on every pass, but only columns not named
                // MWShapeID or ID are added to Fields.
                for (int i = 0; i <= sf.NumFields - 1; i++)
                {
                    clsShapefileTemplateField thisTemplateField = new clsShapefileTemplateField();
                    fld = sf.get_Field(i);
                    // Plain & evaluates both comparisons; on bool values the result is the same as
                    // &&. A column named exactly "ID" is skipped, while "Id" is kept because the
                    // comparison is case-sensitive.
                    if ((fld.Name != "MWShapeID") & (fld.Name != "ID"))
                    {
                        thisTemplateField.ShapefileFieldName = fld.Name;
                        // Double and integer columns get their own type names; every other column
                        // type is treated as "String".
                        if (fld.Type == FieldType.DOUBLE_FIELD)
                        {
                            thisTemplateField.ShapefileFieldType = "Double";
                            // PadRight(25) lines up the hint text. Example: "DEPTH" gets 20
                            // trailing spaces before "(Decimal…". Names longer than 25 characters
                            // are not cut, so their hint starts straight after the name.
                            thisTemplateField.Label = fld.Name.PadRight(25) + "(Decimal; Ex: 1.2, 2.0, 39.81)";
                        }
                        else
                        {
                            if (fld.Type == FieldType.INTEGER_FIELD)
                            {
                                thisTemplateField.ShapefileFieldType = "Integer";
                                thisTemplateField.Label = fld.Name.PadRight(25) + "(Integer; Ex: 1, 2, 3)";
                            }
                            else
                            {
                                thisTemplateField.ShapefileFieldType = "String";
                                thisTemplateField.Label = fld.Name.PadRight(25) + "(Text; Ex: On, Off, N/A)";
                            }
                        }
                        // Overrides the descriptor's constructor default of IsRequired true, so
                        // generated fields are all optional. ShowField keeps its default of true.
                        thisTemplateField.IsRequired = false;
                        thisTemplateField.IsReadOnly = false;
                        Fields.Add(thisTemplateField);
                    }
                }

                HasBeenLoaded = true;
                return true;
            }
        }

        /// <summary>
        /// Returns false when the file is missing or on any exception. A failed load can leave
        /// partly filled dialog values and any fields added before the error, while HasBeenLoaded
        /// stays false.
        /// </summary>
        public bool LoadFromTemplate(string TemplateFileName)
        {
            Initialize();
            this.TemplatePath = TemplateFileName;

            XmlDocument xmlDoc = new XmlDocument();
            try
            {
                if (File.Exists(TemplateFileName))
                {
                    xmlDoc = new XmlDocument();
                    // A null resolver stops the load from fetching external resources, such as
                    // DTDs or entities, that the file refers to.
                    xmlDoc.XmlResolver = null;
                    xmlDoc.Load(TemplateFileName);

                    XmlElement root = xmlDoc.DocumentElement;

                    // Values are read by position: children 0 to 3 are caption, help title, help
                    // text and width, each taken from its first attribute, matching the order
                    // AddOptionsXML writes. A missing Dialog_Options element throws and ends up in
                    // the catch.
                    XmlElement dialog_Options = root["Dialog_Options"];
                    this.DialogCaption = dialog_Options.ChildNodes[0].Attributes[0].InnerText;
                    this.DialogHelpTitle = dialog_Options.ChildNodes[1].Attributes[0].InnerText;
                    this.DialogHelpText = dialog_Options.ChildNodes[2].Attributes[0].InnerText;

                    // An empty width keeps the default of 300. Text that is not a number makes
                    // ToInteger throw, and the method then returns false.
                    if (dialog_Options.ChildNodes[3].Attributes[0].InnerText != "")
                    {
                        this.DialogWidth = Conversions.ToInteger(dialog_Options.ChildNodes[3].Attributes[0].InnerText);
                    }

                    dialog_Options = null;
                    Fields.Clear();
                    XmlNodeList FieldNodes;
                    // GetElementsByTagName matches every descendant element named "Field" at any
                    // depth, in document order.
                    FieldNodes = root.GetElementsByTagName("Field");
                    for (int i = 0; i <= FieldNodes.Count - 1; i++)
                    {
                        XmlNode thisField = FieldNodes.Item(i);

                        clsShapefileTemplateField newfield = new clsShapefileTemplateField();
                        // Children 0 to 7 are read by position: name, type, label, required,
                        // read-only, default, min, max. Any Field with fewer than eight children
                        // throws and the whole load fails.
                        newfield.ShapefileFieldName = thisField.ChildNodes[0].Attributes[0].InnerText;
                        newfield.ShapefileFieldType = thisField.ChildNodes[1].Attributes[0].InnerText;
                        newfield.Label = thisField.ChildNodes[2].Attributes[0].InnerText;
                        // An empty value keeps the constructor default, which is true for
                        // IsRequired and false for IsReadOnly. Boolean.ToString in the writer
                        // produces "True" or "False", which ToBoolean accepts.
                        if (thisField.ChildNodes[3].Attributes[0].InnerText != "")
                        {
                            newfield.IsRequired = Conversions.ToBoolean(thisField.ChildNodes[3].Attributes[0].InnerText);
                        }

                        if (thisField.ChildNodes[4].Attributes[0].InnerText != "")
                        {
                            newfield.IsReadOnly = Conversions.ToBoolean(thisField.ChildNodes[4].Attributes[0].InnerText);
                        }

                        newfield.DefaultVal = thisField.ChildNodes[5].Attributes[0].InnerText;
                        newfield.MinVal = thisField.ChildNodes[6].Attributes[0].InnerText;
                        newfield.MaxVal = thisField.ChildNodes[7].Attributes[0].InnerText;
                        // Every child from index 8 onward is treated as a pick entry, with
                        // attribute 0 as the stored value and attribute 1 as the display text.
                        if (thisField.ChildNodes.Count > 8)
                        {
                            newfield.FixedValues.Clear();
                            newfield.FixedText.Clear();
                            for (int j = 8; j <= thisField.ChildNodes.Count - 1; j++)
                            {
                                newfield.FixedValues.Add(thisField.ChildNodes[j].Attributes[0].InnerText);
                                newfield.FixedText.Add(thisField.ChildNodes[j].Attributes[1].InnerText);
                            }
                        }

                        Fields.Add(newfield);

                    }

                    HasBeenLoaded = true;
                    return true;

                }
                else
                {
                    return false;
                }
            }
            catch (Exception e)
            {
                return false;
            }
        }

        /// <summary>
        /// Builds a fresh document on each call and overwrites the target file. Any exception, such
        /// as an unwritable path, returns false, and TemplatePath is left unchanged.
        /// </summary>
        public bool SaveToTemplate(string TemplateFileName)
        {
            XmlDocument xmlDoc = new XmlDocument();
            try
            {
                string protocolversion = "1";

                // The root carries the type and version attributes. LoadFromTemplate ignores both
                // and reads only the child elements.
                xmlDoc.LoadXml("<shape_template_options type=\"templatefile\" version=\"" + protocolversion + "\">\r\n</shape_template_options>");

                XmlElement root = xmlDoc.DocumentElement;
                AddOptionsXML(ref xmlDoc, ref root);

                xmlDoc.Save(TemplateFileName);
                return true;
            }
            catch (Exception e)
            {
                return false;
            }
        }

        /// <summary>
        /// Writes the four dialog options, then one Field element per visible descriptor. The
        /// element order here is the positional layout LoadFromTemplate expects.
        /// </summary>
        private void AddOptionsXML(ref XmlDocument doc, ref XmlElement Parent)
        {
            XmlElement Options = doc.CreateElement("Dialog_Options");
            XmlNode DCaptionValue = doc.CreateNode(XmlNodeType.Element, "Dialog_Caption", "");
            XmlAttribute DCaptionAttrib = doc.CreateAttribute("value");
            DCaptionAttrib.InnerText = this.DialogCaption;
            // AppendChild returns the node it appended, so the "value" attribute lands on the new
            // child element, not on Options.
            Options.AppendChild(DCaptionValue).Attributes.Append(DCaptionAttrib);

            XmlNode DHelpTitleValue = doc.CreateNode(XmlNodeType.Element, "Dialog_HelpTitle", "");
            XmlAttribute DHelpTitleAttrib = doc.CreateAttribute("value");
            DHelpTitleAttrib.InnerText = DialogHelpTitle;
            Options.AppendChild(DHelpTitleValue).Attributes.Append(DHelpTitleAttrib);

            XmlNode DHelpTextValue = doc.CreateNode(XmlNodeType.Element, "Dialog_HelpText", "");
            XmlAttribute DHelpTextAttrib = doc.CreateAttribute("value");
            DHelpTextAttrib.InnerText = this.DialogHelpText;
            Options.AppendChild(DHelpTextValue).Attributes.Append(DHelpTextAttrib);

            XmlNode DWidthValue = doc.CreateNode(XmlNodeType.Element, "Dialog_Width", "");
            XmlAttribute DWidthAttrib = doc.CreateAttribute("value");
            DWidthAttrib.InnerText = this.DialogWidth.ToString();
            Options.AppendChild(DWidthValue).Attributes.Append(DWidthAttrib);

            Parent.AppendChild(Options);

            for (int i = 0; i <= Fields.Count - 1; i++)
            {
                clsShapefileTemplateField thisfield = Fields[i];
                // Descriptors with ShowField false are not written, so they are absent after
                // saving and reloading.
                if (thisfield.ShowField == true)
                {
                    XmlElement Field = doc.CreateElement("Field");
                    XmlNode EShapefileFieldNameValue = doc.CreateNode(XmlNodeType.Element, "Field_ShapefileFieldName", "");
                    XmlAttribute EShapefileFieldNameAttrib = doc.CreateAttribute("value");
                    EShapefileFieldNameAttrib.InnerText = thisfield.ShapefileFieldName;
                    Field.AppendChild(EShapefileFieldNameValue).Attributes.Append(EShapefileFieldNameAttrib);

                    XmlNode ETypeValue = doc.CreateNode(XmlNodeType.Element, "Field_Type", "");
                    XmlAttribute ETypeAttrib = doc.CreateAttribute("value");
                    ETypeAttrib.InnerText = thisfield.ShapefileFieldType;
                    Field.AppendChild(ETypeValue).Attributes.Append(ETypeAttrib);

                    XmlNode ELabelValue = doc.CreateNode(XmlNodeType.Element, "Field_Label", "");
                    XmlAttribute ELabelAttrib = doc.CreateAttribute("value");
                    ELabelAttrib.InnerText = thisfield.Label;
                    Field.AppendChild(ELabelValue).Attributes.Append(ELabelAttrib);

                    XmlNode ERequiredValue = doc.CreateNode(XmlNodeType.Element, "Field_Required", "");
                    XmlAttribute ERequiredAttrib = doc.CreateAttribute("value");
                    ERequiredAttrib.InnerText = thisfield.IsRequired.ToString();
                    Field.AppendChild(ERequiredValue).Attributes.Append(ERequiredAttrib);

                    XmlNode EReadOnlyValue = doc.CreateNode(XmlNodeType.Element, "Field_ReadOnly", "");
                    XmlAttribute EReadOnlyAttrib = doc.CreateAttribute("value");
                    EReadOnlyAttrib.InnerText = thisfield.IsReadOnly.ToString();
                    Field.AppendChild(EReadOnlyValue).Attributes.Append(EReadOnlyAttrib);

                    XmlNode EDefaultValue = doc.CreateNode(XmlNodeType.Element, "Field_Default", "");
                    XmlAttribute EDefaultAttrib = doc.CreateAttribute("value");
                    EDefaultAttrib.InnerText = thisfield.DefaultVal;
                    Field.AppendChild(EDefaultValue).Attributes.Append(EDefaultAttrib);

                    // Min comes before Max, which matches positions 6 and 7 in the reader.
                    XmlNode EMinValue = doc.CreateNode(XmlNodeType.Element, "Field_Min", "");
                    XmlAttribute EMinAttrib = doc.CreateAttribute("value");
                    EMinAttrib.InnerText = thisfield.MinVal;
                    Field.AppendChild(EMinValue).Attributes.Append(EMinAttrib);

                    XmlNode EMaxValue = doc.CreateNode(XmlNodeType.Element, "Field_Max", "");
                    XmlAttribute EMaxAttrib = doc.CreateAttribute("value");
                    EMaxAttrib.InnerText = thisfield.MaxVal;
                    Field.AppendChild(EMaxValue).Attributes.Append(EMaxAttrib);

                    // Pick entries follow the eight fixed children, which is why the reader starts
                    // at index 8. The loop counts FixedText and uses the same index into
                    // FixedValues.
                    for (int j = 0; j <= thisfield.FixedText.Count - 1; j++)
                    {
                        XmlNode EPickValue = doc.CreateNode(XmlNodeType.Element, "Field_Pick", "");
                        XmlAttribute EPickAttrib = doc.CreateAttribute("value");
                        XmlAttribute EPickTextAttrib = doc.CreateAttribute("text");
                        EPickAttrib.InnerText = thisfield.FixedValues[j];
                        EPickTextAttrib.InnerText = thisfield.FixedText[j];
                        EPickValue.Attributes.Append(EPickAttrib);
                        EPickValue.Attributes.Append(EPickTextAttrib);
                        Field.AppendChild(EPickValue);
                    }

                    Parent.AppendChild(Field);
                }
            }
        }
    }

    /// <summary>
    /// Describes one shapefile attribute within a template: which column it maps to, its type name,
    /// label, constraints and optional pick list.
    /// </summary>
    public class clsShapefileTemplateField
    {
        public bool ShowField;
        public string ShapefileFieldName;
        public string ShapefileFieldType;
        public string Label;
        public bool IsRequired;
        public bool IsReadOnly;
        public string DefaultVal;
        public string MaxVal;
        public string MinVal;
        public List<string> FixedValues;
        public List<string> FixedText;

        public clsShapefileTemplateField()
        {
            // Defaults apply to fields read from a template whose required or read-only value is
            // empty. Generation from a shapefile overrides IsRequired to false.
            ShowField = true;
            ShapefileFieldName = "";
            ShapefileFieldType = "String";
            Label = "";
            IsRequired = true;
            IsReadOnly = false;
            DefaultVal = "";
            MaxVal = "";
            MinVal = "";
            // The two lists run in parallel: FixedValues[i] is stored, and FixedText[i] is its
            // matching display text.
            FixedValues = new List<string>();
            FixedText = new List<string>();
        }
    }
}
