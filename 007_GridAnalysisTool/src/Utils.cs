/*
 * Looks up shapefile attribute fields by name and adds a field when none matches, returning its
 * index for later cell edits.
 */
using System;
using MapWinGIS;

namespace GridAnalysisTool
{
    class Utils
    {
        /// <summary>
        /// Returns the index of the first field whose name matches exactly, or -1 when none does.
        /// </summary>
        public int returnFldId(Shapefile SF, string fldName)
        {
            for (int i = 0; i < SF.NumFields; i++)
            {
                if (SF.get_Field(i).Name == fldName)
                    return i;
            }
            return -1;
        }

        public int addNewDFld(ref Shapefile SF, string fldName, FieldType flType)
        {    
            // An existing field is returned as is, even if its type differs from `flType`.
            int fldId = returnFldId(SF,fldName);
            if (fldId == -1)
            {
                SF.StartEditingTable(null);
                
                Field FLD = new Field();
                FLD.Name = fldName;
                FLD.Type = flType;
                FLD.Width = 10;
                FLD.Precision = 3;

                // The new field is placed after all existing fields.
                fldId = SF.NumFields;
                SF.EditInsertField(FLD, ref fldId,null);
                SF.StopEditingTable(true,null);
            }
            return fldId;
        }
    }
}
