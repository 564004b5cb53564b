/*
 * Exposes a COM-visible converter that unpacks the original entries of a package file into a
 * folder on disk. A COM client calls Convert with the package path and an existing output folder.
 * The method opens the package, reads its entries as name-to-stream pairs, and writes each entry
 * out as a separate file. Any failure, including a missing input file or folder, is reported as
 * false instead of an exception.
 */
using Microsoft.Win32;
using mypkg;
using System;
using System.IO;
using System.Runtime.InteropServices;

namespace Import
{
    [Guid("F2786BCF-6AF5-4969-80BA-973408E0D727")]
    [ComVisible(true)]
    public interface IImport
    {
        [DispId(1)]
        bool Convert(string filename,string outPath);
    }

    [Guid("745CE5EE-B705-4E47-82F2-0B46489D80DC")]
    [ComVisible(true)]
    public class ImportClass : IImport
    {
        bool IImport.Convert(string filename, string outPath)
        {
            bool isSuccess = false;
            try
            {
                // Both paths must already exist. Throwing here jumps to the catch, so the caller
                // just gets false.
                if (!File.Exists(filename) || !Directory.Exists(outPath))
                {
                    throw new Exception();
                }
                MYPKGFile file = MYPKGFile.Open(filename,FileMode.Open,FileAccess.Read);
                var dict = file.GetOriginTitle(false);
                string keyStr = Path.GetFileNameWithoutExtension(filename);
                switch (file.HeadInfo.type)
                {
                    // Virtual set packages get their own subfolder named after the package file,
                    // so set.mypkg unpacks into a folder named set under outPath. Other types
                    // write straight into outPath.
                    case PKGSourceType.VirtualSet:
                        {
                            outPath = outPath + "\\";
                            outPath = outPath + keyStr + "\\";
                            Directory.CreateDirectory(outPath);
                            break;
                        }
                }

                foreach (var kv in dict)
                {
                    keyStr = Path.GetFileNameWithoutExtension(kv.Key);
                    string extention = Path.GetExtension(kv.Key);
                    // An entry named clip.quicktime is written as clip.mov, and every other
                    // extension is kept as is.
                    if (extention == ".quicktime")
                    {
                        extention = ".mov";
                    }
                    FileStream fs = File.Create(outPath + "\\" + keyStr + extention);
                    kv.Value.CopyTo(fs);
                    fs.Close();
                }

                file.Dispose();
                isSuccess = true;
            }
            catch (Exception)
            {
                isSuccess = false;
            }
            return isSuccess;
        }
    }
}
