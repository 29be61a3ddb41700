/*
 * Builds the drop-down choices for a report's database-connection property from the connections in
 * GlobalFile.glbProject.dbConnections. The list starts with an empty entry, then holds each
 * connection name that is non-null and non-empty, trimmed, and at most 30 characters long. It is
 * rebuilt from the project's current connections on every call, and any exception is logged so the
 * caller still gets the names gathered so far.
 */
using System;
using System.Collections.Generic;

namespace ValvoTra
{
    public class DBReportDBConnectionConverter : System.ComponentModel.TypeConverter
    {
        public override bool GetStandardValuesSupported(System.ComponentModel.ITypeDescriptorContext context)
        {
            return true;
        }

        public override System.ComponentModel.TypeConverter.StandardValuesCollection GetStandardValues(System.ComponentModel.ITypeDescriptorContext context)
        {
            List<string> DBName = new List<string>();

            // Added before the try block, so the empty choice is present even when there are no
            // connections or reading them throws.
            DBName.Add(string.Empty);

            try
            {
                if ( GlobalFile.glbProject.dbConnections != null  &&  GlobalFile.glbProject.dbConnections.Count > 0 )
                {
                    int loopTo = GlobalFile.glbProject.dbConnections.Count - 1;

                    for ( int i = 0; i <= loopTo; i++ )
                    {
                        if ( GlobalFile.glbProject.dbConnections[i] != null  &&  !(GlobalFile.glbProject.dbConnections[i].Name == null) 
                            && !(GlobalFile.glbProject.dbConnections[i].Name == string.Empty) )
                        {
                            string newDB = GlobalFile.glbProject.dbConnections[i].Name.Trim();

                            // Names over 30 characters after trimming are silently left out of the
                            // list rather than cut short.
                            if ( newDB.Length <= 30 )
                                DBName.Add(newDB);
                        }
                    }
                }
            }
            catch (Exception ex)
            {
                GlobalFile.WriteToErrorLog(ex.ToString());
            }

            return new System.ComponentModel.TypeConverter.StandardValuesCollection(DBName);
        }
    }
}
