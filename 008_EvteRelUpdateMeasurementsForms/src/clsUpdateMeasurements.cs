using System;
using System.Collections.Generic;
using System.Globalization;
using System.Text.RegularExpressions;
using System.Windows.Forms;
using MapWindow.Interfaces;
using MapWinGIS;
using EvteRel.UpdateMeasurements.Forms;

namespace EvteRel.UpdateMeasurements.Classes
{
    /// <summary>
    /// The work behind frmUpdateMeasurements: the layers and fields it offers, and the measuring.
    /// </summary>
    public class clsUpdateMeasurements
    {
        /// <summary>Metres in one of each linear unit of cboShpUnits; DecimalDegrees is measured on the sphere.</summary>
        private static readonly Dictionary<string, double> MetresPerUnit = new Dictionary<string, double>
        {
            { "Centimeters", 0.01 }, { "Feet", 0.3048 }, { "Inches", 0.0254 }, { "Kilometers", 1000 },
            { "Meters", 1 }, { "Miles", 1609.344 }, { "Millimeters", 0.001 }, { "Yards", 0.9144 }
        };

        private const string Degrees = "DecimalDegrees";

        /// <summary>Mean earth radius in metres.</summary>
        private const double EarthRadius = 6371008.8;

        private IMapWin _mapWin;

        public clsUpdateMeasurements(IMapWin mapWin)
        {
            _mapWin = mapWin;
        }

        /// <summary>
        /// Lists the polygon and polyline layers of the map and selects the current one (else the first),
        /// whose projection must give the shapefile units. Fills the calculated units.
        /// </summary>
        public void FillComboboxLayers(frmUpdateMeasurements form)
        {
            MyLayersList start = null;
            for (int i = 0; i < _mapWin.Layers.NumLayers; i++)
            {
                Layer layer = _mapWin.Layers[_mapWin.Layers.GetHandle(i)];
                if (layer.LayerType != eLayerType.PolygonShapefile && layer.LayerType != eLayerType.LineShapefile)
                    continue;
                MyLayersList item = new MyLayersList(layer);
                form.cboLayers.Items.Add(item);
                if (start == null || layer.Handle == _mapWin.Layers.CurrentLayer)
                    start = item;
            }
            foreach (string unit in form.cboShpUnits.Items)
            {
                if (MetresPerUnit.ContainsKey(unit))
                    form.cboCalculatedUnits.Items.Add(unit);
            }
            if (start == null)
                return;

            // Selecting the layer fills its fields and shapefile units through the form's events.
            form.cboLayers.SelectedItem = start;
            form.cboCalculatedUnits.SelectedItem = "Meters";
            if (form.cboShpUnits.SelectedIndex < 0)
                throw new ProjectionUnknown("The layer " + start + " has no projection with known units. Set its projection (.prj) first.");
        }

        /// <summary>Shows the attribute group of the layer type, or the start group for other layers.</summary>
        public void ShowHideGroupBoxes(frmUpdateMeasurements form, eLayerType layerType)
        {
            form.grpBoxAttributesPolygon.Visible = layerType == eLayerType.PolygonShapefile;
            form.grpBoxAttributesPolyline.Visible = layerType == eLayerType.LineShapefile;
            form.grpBoxStart.Visible = !form.grpBoxAttributesPolygon.Visible && !form.grpBoxAttributesPolyline.Visible;
        }

        /// <summary>Lists the layer's fields for area, perimeter and length, and selects the units of its projection.</summary>
        public void FillFields(frmUpdateMeasurements form, MyLayersList layer)
        {
            FillFieldLists(form, layer.Shapefile);
            string units = ProjectionUnits(layer.Shapefile.Projection);
            form.cboShpUnits.SelectedIndex = units == null ? -1 : form.cboShpUnits.Items.IndexOf(units);
        }

        /// <summary>
        /// Lists the fields for area, perimeter and length. Each list keeps the field it held, or the one
        /// of Written (the fields just written, -1 for none) in the same order; else the first is selected.
        /// </summary>
        private static void FillFieldLists(frmUpdateMeasurements form, Shapefile sf, params int[] written)
        {
            ComboBox[] lists = { form.cboArea, form.cboPerimeter, form.cboLength };
            for (int c = 0; c < lists.Length; c++)
            {
                ComboBox cbo = lists[c];
                string keep = written.Length > c && written[c] >= 0 ? sf.get_Field(written[c]).Name : (string)cbo.SelectedItem;
                cbo.Items.Clear();
                for (int i = 0; i < sf.NumFields; i++)
                    cbo.Items.Add(sf.get_Field(i).Name);
                if (cbo.Items.Count > 0)
                    cbo.SelectedIndex = keep == null ? 0 : Math.Max(0, cbo.Items.IndexOf(keep));
            }
        }

        /// <summary>
        /// The cboShpUnits entry of a WKT projection: DecimalDegrees for a geographic one, else the
        /// linear unit whose factor matches the last UNIT; null when there is none.
        /// </summary>
        private static string ProjectionUnits(string wkt)
        {
            wkt = wkt.Trim();
            if (wkt.StartsWith("GEOGCS", StringComparison.OrdinalIgnoreCase))
                return Degrees;
            if (!wkt.StartsWith("PROJCS", StringComparison.OrdinalIgnoreCase))
                return null;
            MatchCollection units = Regex.Matches(wkt, @"UNIT\[\s*""[^""]*""\s*,\s*([-+0-9.eE]+)", RegexOptions.IgnoreCase);
            double factor;
            if (units.Count == 0 || !double.TryParse(units[units.Count - 1].Groups[1].Value, NumberStyles.Float, CultureInfo.InvariantCulture, out factor))
                return null;
            foreach (KeyValuePair<string, double> unit in MetresPerUnit)
            {
                if (Math.Abs(factor / unit.Value - 1) < 1e-5)
                    return unit.Key;
            }
            return null;
        }

        /// <summary>
        /// Writes the area and perimeter (polygons) or length (polylines) of every shape of the selected
        /// layer into the chosen fields, creating the new ones, in the calculated units.
        /// </summary>
        public void UpdateMeasurements(frmUpdateMeasurements form)
        {
            MyLayersList layer = (MyLayersList)form.cboLayers.SelectedItem;
            Shapefile sf = layer.Shapefile;
            string shpUnits = (string)form.cboShpUnits.SelectedItem;
            if (shpUnits == null)
                throw new ProjectionUnknown("Select the units of the shapefile.");
            bool degrees = shpUnits == Degrees;
            // Degrees are measured in metres on the sphere.
            double toUnits = (degrees ? 1 : MetresPerUnit[shpUnits]) / MetresPerUnit[(string)form.cboCalculatedUnits.SelectedItem];
            bool polygon = layer.LayerType == eLayerType.PolygonShapefile;

            sf.StartEditingTable(form);
            int areaField = -1, perimeterField = -1, lengthField = -1;
            if (polygon)
            {
                areaField = GetField(sf, form.radioAreaExisting, form.radioAreaNew, form.cboArea, form.txtArea, form.numPrecisionArea, form);
                perimeterField = GetField(sf, form.radioPerimeterExisting, form.radioPerimeterNew, form.cboPerimeter, form.txtPerimeter, form.numPrecisionPerimeter, form);
            }
            else
            {
                lengthField = GetField(sf, form.radioLengthExisting, form.radioLengthNew, form.cboLength, form.txtLength, form.numPrecisionLength, form);
            }

            form.ProgBar.Visible = true;
            int n = sf.NumShapes, percent = -1;
            for (int i = 0; i < n; i++)
            {
                double length, area;
                Measure(sf.get_Shape(i), degrees, out length, out area);
                if (areaField >= 0)
                    sf.EditCellValue(areaField, i, area * toUnits * toUnits);
                if (perimeterField >= 0)
                    sf.EditCellValue(perimeterField, i, length * toUnits);
                if (lengthField >= 0)
                    sf.EditCellValue(lengthField, i, length * toUnits);
                if ((i + 1) * 100 / n != percent)
                {
                    percent = (i + 1) * 100 / n;
                    form.Progress("", percent, "Updating measurements: " + percent + "%");
                }
            }
            sf.StopEditingTable(true, form);
            // New fields now count as existing ones, and each list shows the field just written.
            FillFieldLists(form, sf, areaField, perimeterField, lengthField);
        }

        /// <summary>The index of the chosen existing field, of the new field inserted at the end, or -1 for none.</summary>
        private static int GetField(Shapefile sf, RadioButton existing, RadioButton isNew, ComboBox cbo, TextBox name, NumericUpDown precision, ICallback cBack)
        {
            if (existing.Checked)
                return cbo.SelectedIndex;
            if (!isNew.Checked)
                return -1;
            Field field = new Field { Name = name.Text, Type = FieldType.DOUBLE_FIELD, Width = 20, Precision = (int)precision.Value };
            int index = sf.NumFields;
            sf.EditInsertField(field, ref index, cBack);
            return index;
        }

        /// <summary>
        /// The length of all parts and the area they enclose (rings clockwise count, counter-clockwise
        /// holes subtract), in shapefile units, or in metres on the sphere when the points are degrees.
        /// </summary>
        private static void Measure(Shape shape, bool degrees, out double length, out double area)
        {
            length = 0;
            area = 0;
            for (int p = 0; p < shape.NumParts; p++)
            {
                int last = p + 1 < shape.NumParts ? shape.get_Part(p + 1) : shape.numPoints;
                for (int i = shape.get_Part(p) + 1; i < last; i++)
                {
                    MapWinGIS.Point a = shape.get_Point(i - 1), b = shape.get_Point(i);
                    if (degrees)
                    {
                        double lat1 = a.y * Math.PI / 180, lat2 = b.y * Math.PI / 180, dLon = (b.x - a.x) * Math.PI / 180;
                        double h = Math.Pow(Math.Sin((lat2 - lat1) / 2), 2) + Math.Cos(lat1) * Math.Cos(lat2) * Math.Pow(Math.Sin(dLon / 2), 2);
                        length += 2 * EarthRadius * Math.Asin(Math.Sqrt(h));
                        area += dLon * (2 + Math.Sin(lat1) + Math.Sin(lat2)) * EarthRadius * EarthRadius / 2;
                    }
                    else
                    {
                        length += Math.Sqrt((b.x - a.x) * (b.x - a.x) + (b.y - a.y) * (b.y - a.y));
                        area += (b.x - a.x) * (b.y + a.y) / 2;
                    }
                }
            }
            area = Math.Abs(area);
        }
    }

    /// <summary>An entry of cboLayers: a polygon or polyline layer of the map.</summary>
    public class MyLayersList
    {
        public MyLayersList(Layer layer)
        {
            Handle = layer.Handle;
            Name = layer.Name;
            LayerType = layer.LayerType;
            Shapefile = (Shapefile)layer.GetObject();
        }

        public int Handle { get; }
        public string Name { get; }
        public eLayerType LayerType { get; }
        public Shapefile Shapefile { get; }

        public override string ToString()
        {
            return Name;
        }
    }

    /// <summary>The shapefile's units can't be told from its projection.</summary>
    public class ProjectionUnknown : Exception
    {
        public ProjectionUnknown(string message) : base(message)
        {
        }
    }
}
