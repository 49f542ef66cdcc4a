// Builds the attribute-entry template of a shapefile (from FILE.shp.template when it exists, else
// from the shapefile's fields), prints its fields and saves it as FILE.shp.template.
using System;
using System.IO;
using mwSampling;

static class Program
{
    static int Main(string[] args)
    {
        if (args.Length != 1)
        {
            Console.Error.WriteLine("usage: template FILE.shp");
            return 2;
        }
        clsShapefileTemplate template = new clsShapefileTemplate();
        if (!template.LoadFromShapefile(args[0], true))
        {
            Console.Error.WriteLine("cannot open " + args[0]);
            return 1;
        }
        foreach (clsShapefileTemplateField field in template.Fields)
            Console.WriteLine(field.ShapefileFieldName + "\t" + field.ShapefileFieldType + "\t" + field.Label);
        string templatePath = Path.GetFullPath(args[0]) + ".template";
        if (!template.SaveToTemplate(templatePath))
        {
            Console.Error.WriteLine("cannot save " + templatePath);
            return 1;
        }
        Console.WriteLine("saved " + templatePath);
        return 0;
    }
}
