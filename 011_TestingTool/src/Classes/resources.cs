using System.IO;
using System.Reflection;

namespace TestingTool.Classes
{
    public static class Resources
    {
        /// <summary>
        /// Set by CheckResources; CheckBinaryfile relies on it having run first.
        /// </summary>
        private static Assembly myAssembly;
        private static string assemblyName;

        /// <summary>
        /// Copies each embedded file into testResultsFolder once. An existing file is never
        /// overwritten, so a copy edited by the user survives restarts.
        /// </summary>
        public static void CheckResources(string testResultsFolder, string databaseFilename)
        {
            //* get the current assembly
            myAssembly = Assembly.GetExecutingAssembly();
            //* assembly name according to which the resources are stored in
            assemblyName = myAssembly.GetName(false).Name;
            // Check all the binary files
            CheckBinaryfile(testResultsFolder, databaseFilename);
            CheckBinaryfile(testResultsFolder, "mwLogo.png");
            CheckBinaryfile(testResultsFolder, "testresults.xsl");
        }

        private static void CheckBinaryfile(string testResultsFolder, string filename)
        {
            //* Add filename to resident path
            string filenameFull = Path.Combine(testResultsFolder, filename);
            if (File.Exists(filenameFull)) return;

            // Form the full name of the resource using the information above.
            string resourceName = assemblyName + ".Resources." + filename;

            // Load the data stream from resource.
            using (Stream stream = myAssembly.GetManifestResourceStream(resourceName))
            {
                // A filename with no matching embedded resource is skipped without a file or an
                // error.
                if (stream == null) return;
                var bytes = new byte[stream.Length];
                stream.Read(bytes, 0, (int) stream.Length);
                // Save the bytes to the image file.
                using (var streamFile = new FileStream(filenameFull, FileMode.Create))
                {
                    streamFile.Write(bytes, 0, (int) stream.Length);
                    streamFile.Close();
                }
            }
        }
    }
}
