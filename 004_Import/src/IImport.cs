/*
 * Exposes to COM one method, dispatch id 1, that converts a file into an output folder.
 */
using System;
using System.Runtime.InteropServices;

namespace Import
{
    //GUIDはランダムに生成する
    [ComVisible(true)]
    [Guid("F2786BCF-6AF5-4969-80BA-973408E0D727")]
    public interface IImport
    {
        [DispId(1)]
        bool Convert(string filename,string outPath);
    }
}
