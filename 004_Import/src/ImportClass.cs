/*
 * Implements the COM conversion: it opens the package read-only, takes its name-to-stream map, and
 * writes each stream as a file in the output folder, renaming .quicktime to .mov. For VirtualSet
 * packages, the output goes into a new subfolder named after the input file. Any exception shows a
 * message box and makes the method return false.
 */
using mypkg;
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Windows.Forms;
using System.Runtime.InteropServices;

namespace Import
{
    //GUIDはランダムに生成する
    [ComVisibleAttribute(true)]
    [Guid("2FE91B78-DFF4-4A36-80DA-A2B90A88E4CA")]
    public class ImportClass : IImport
    {

        bool IImport.Convert(string filename, string outPath)
        {


            bool result = false;

            try
            {

                //存在確認

                if (!File.Exists(filename))
                {
                    // A missing input file or output folder jumps straight to the catch, so the
                    // result is false.
                    throw new Exception();
                }
                if (!Directory.Exists(outPath))
                {
                    throw new Exception();
                }

                string transferPath;

                //元のピクトグラムを入手

                MYPKGFile file = MYPKGFile.Open(filename, FileMode.Open, FileAccess.Read);

                Dictionary<string, Stream> picts = file.GetOriginTitle(false);

                transferPath = Path.GetFileNameWithoutExtension(filename);

                //パックシリーズなら特殊

                if (file.HeadInfo.type == PKGSourceType.VirtualSet)
                {
                    // Example: outPath C:\out and input a.pkg give C:\out\a\, which is created if
                    // absent.
                    outPath += "\\";
                    outPath += transferPath + "\\";
                    Directory.CreateDirectory(outPath);
                }

                switch (file.HeadInfo.type)
                {
                    case PKGSourceType.XAML:
                    case PKGSourceType.GT:
                    // Every type, including the listed ones, takes the same copy path.
                    default:

                        //ARTWORKまたは背景をコピー

                        foreach (var pict in picts)
                        {


                            // transferPath is reused for each entry, replacing the input name used
                            // above.
                            transferPath = Path.GetFileNameWithoutExtension(pict.Key);
                            string extension = Path.GetExtension(pict.Key);

                            //quicktimeを.movに
                            if (extension == ".quicktime")
                            {
                                extension = ".mov";
                            }

                            // File.Create overwrites an existing file of the same name, so
                            // duplicate entry names leave only the last one.
                            FileStream write = File.Create(outPath + "\\" + transferPath + extension);

                            pict.Value.CopyTo(write);

                            write.Close();
                        }

                        break;
                }

                file.Dispose();

                // True is set only after every entry has been copied.
                result = true;

            }
            catch (Exception e)
            {
                MessageBox.Show(e.Message);
                result = false;
            }

            return result;

        }

    }
}
