using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading;
using Import;
using mypkg;
using Newtonsoft.Json;
using SelviRo;

namespace Host
{
    /// <summary>
    /// Does the hosts' part for the plug-ins and the package library.
    /// </summary>
    static class Program
    {
        const string UsageText =
            "Host pack <type> <no> <file|folder> <out.pkg>   build a package (type: XAML, GT, Image, VirtualSet, ...)\n" +
            "Host import <package> <folder>                  convert a package into a folder through IImport\n" +
            "Host selviro <title.gtzip|.gtxml> <prop> <text> play a GT title through ISelviRo, setting one prop";

        static int Main(string[] args)
        {
            switch (args.Length > 0 ? args[0] : "")
            {
                case "pack":
                    return Pack(args);
                case "import":
                    return Import(args);
                case "selviro":
                    return args.Length == 4 ? PlayTitle(args[1], args[2], args[3]) : Usage();
                default:
                    return Usage();
            }
        }

        static int Usage()
        {
            Console.Error.WriteLine(UsageText);
            return 2;
        }

        // A folder is packed as the list of its entries, a file by its path.
        static int Pack(string[] args)
        {
            if (args.Length != 5) return Usage();
            var type = (PKGSourceType)Enum.Parse(typeof(PKGSourceType), args[1], true);
            string no = args[2], input = args[3], output = args[4];
            using (var pkg = MYPKGFile.Open(output, FileMode.Create, FileAccess.Write))
            {
                pkg.HeadInfo = new HeadInfo { no = no, name = no, type = type, ext = Path.GetExtension(input) };
                if (Directory.Exists(input))
                    pkg.SetContentFromUriList(Directory.GetFileSystemEntries(input).ToList());
                else
                    pkg.SetContentFromPath(input);
                pkg.Save();
            }
            Console.WriteLine(output);
            return 0;
        }

        // As a COM host does: the plug-in is reached through its interface only, and is given the folder as a full
        // path (it builds its paths with backslashes, as a Windows host's absolute paths expect).
        static int Import(string[] args)
        {
            if (args.Length != 3) return Usage();
            string package = args[1], folder = Path.GetFullPath(args[2]);
            IImport import = new ImportClass();
            bool ok = import.Convert(package, folder);
            Console.WriteLine(ok);
            return ok ? 0 : 1;
        }

        // A host's part: no window to notify (hWnd 0), so the state is polled.
        static int PlayTitle(string title, string prop, string text)
        {
            ISelviRo gt = new SelviRoClass();
            int w = 0, h = 0;
            if (!gt.Init("Host", IntPtr.Zero, 25, 1) || !gt.Load(title) || !gt.GetSize(ref w, ref h))
                return 1;
            Console.WriteLine($"size {w}x{h}\nstoryboards {gt.GetStoryboard()}\nprops {gt.GetProps()}");
            gt.SetProps(JsonConvert.SerializeObject(new[] { new { Name = prop, Text = text } }));
            Console.WriteLine($"props {gt.GetProps()}\nTransitionIn {gt.TransitionIn()}");
            while (!gt.IsTransitionStoped())
                Thread.Sleep(40);
            Console.WriteLine($"intro stopped\nTransitionOut {gt.TransitionOut()}");
            while (!gt.IsTransitionStoped())
                Thread.Sleep(40);
            return gt.DeInit() ? 0 : 1;
        }
    }
}
