using Newtonsoft.Json;
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Security.Cryptography;
using System.Text;
using System.Xml.Linq;

namespace mypkg
{
    public class MYPKGFile : IDisposable
    {
        private const int READ_BUFF_SIZE = 4096;

        private readonly static byte[] NORTARIX_TITLE_FILE_FORMAT_SUFFIX = new byte[] { 0x67, 0xF8, 0xBC };
        public static Validation GobalValidation = null;

        //文件句柄
        private Stream fileStream;
        //启动流
        private MemoryStream openStream;
        //头部解密流
        private MemoryStream decryptionHeadStream;
        //头部长度流
        private MemoryStream headLenStream;
        //头部流
        private MemoryStream headStream;
        //内容流
        private MemoryStream contentStream;
        //资源处理
        private IMaterialSource materialSource = null;
        //加密工具
        private Encryption encryption;
        private string ID { get; }
        //验证工具
        public Validation Validation { get; set; } = null;

        #region 构造
        private string path = "";
        private MYPKGFile(Encryption encryption)
        {
            try
            {
                ID = Guid.NewGuid().ToString();
                if (encryption == null)
                    encryption = CustomEncryption.Instance;
                this.encryption = encryption;
            }
            catch { throw; }
        }
        #endregion

        #region 静态工具
        public static bool IsNortaRixTitleFile(Stream stream)
        {
            if (stream.Length < 3)
            {
                return false;
            }
            byte[] buff = new byte[NORTARIX_TITLE_FILE_FORMAT_SUFFIX.Length];
            stream.Read(buff, 0, buff.Length);
            return buff.SequenceEqual(NORTARIX_TITLE_FILE_FORMAT_SUFFIX);
        }

        public static bool IsNortaRixTitleFile(string filePath)
        {
            using (FileStream fileStream = new FileStream(filePath, FileMode.Open, FileAccess.Read))
            {
                return IsNortaRixTitleFile(fileStream);
            }
        }

        public static PKGSourceType GetType(string filePath)
        {
            using (FileStream fileStream = new FileStream(filePath, FileMode.Open, FileAccess.Read))
            {
                byte[] buff = new byte[NORTARIX_TITLE_FILE_FORMAT_SUFFIX.Length + sizeof(int)];
                fileStream.Read(buff, 0, buff.Length);
                return (PKGSourceType)BitConverter.ToInt32(buff, NORTARIX_TITLE_FILE_FORMAT_SUFFIX.Length);
            }
        }

        public static string Temp_Folder = Path.GetTempPath();

        public static bool IsAlive(string filePath, Encryption encryption = null)
        {
            var head = GetHeadInfo(filePath, encryption);
            var gobal = GobalValidation;
            if (gobal != null)
            {
                return gobal.IsAvailable(head);
            }
            return false;
        }

        public static void IsAliveAndTrial(string filePath, Encryption encryption, out bool isAlive, out bool isTrial)
        {
            isAlive = false;
            isTrial = false;
            var head = GetHeadInfo(filePath, encryption);
            var gobal = GobalValidation;
            if (gobal != null)
            {
                isAlive = gobal.IsAvailable(head);
            }
            isTrial = head.expireMode == ExpireMode.Trial;
        }

        public static HeadInfo GetHeadInfo(string filePath, Encryption encryption)
        {
            using (FileStream pkgStream = new FileStream(filePath, FileMode.Open, FileAccess.Read))
            {
                var length =
                    NORTARIX_TITLE_FILE_FORMAT_SUFFIX.Length + sizeof(int) + sizeof(long);
                var lengthIndex = NORTARIX_TITLE_FILE_FORMAT_SUFFIX.Length + sizeof(int);
                var headerBuffer = new byte[length];
                pkgStream.Read(headerBuffer, 0, headerBuffer.Length);
                var headLenBuffer = new byte[BitConverter.ToInt64(headerBuffer, lengthIndex)];
                pkgStream.Read(headLenBuffer, 0, headLenBuffer.Length);
                encryption = encryption ?? CustomEncryption.Instance;
                var bytes = encryption.Decrypt(headLenBuffer);
                var stream = new MemoryStream(bytes, false);
                return stream.ToHead();
            }
        }

        public static void ChangeHeadInfo(string filePath, Encryption encryption, Action<HeadInfo> changeAction)
        {
            HeadInfo head = null;
            Stream content = new MemoryStream();
            using (var pkgFile = Open(filePath, FileMode.Open, FileAccess.Read))
            {
                head = pkgFile.HeadInfo;
                pkgFile.Content.CopyTo(content);
            }
            if (changeAction != null) changeAction(head);
            using (var pkgFile = Open(filePath, FileMode.Create, FileAccess.Write))
            {
                pkgFile.HeadInfo = head;
                pkgFile.SaveAs(content as MemoryStream);
            }
        }

        #endregion

        #region 静态工厂

        public static MYPKGFile Open(Stream stream, FileMode mode, FileAccess access)
        {
            return Open(stream, mode, access, null);
        }
        public static MYPKGFile Open(Stream stream, FileMode mode, FileAccess access, Encryption encryption)
        {
            MYPKGFile myPKG = null;
            try
            {
                myPKG = new MYPKGFile(encryption) { Validation = GobalValidation };
                myPKG.path = "";
                myPKG.fileStream = stream;
                if ((access & FileAccess.Read) == FileAccess.Read)
                {
                    myPKG.openStream = new MemoryStream();
                    /*****检查文件是否符合格式 nortarix+type*******/
                    if (!IsNortaRixTitleFile(myPKG.fileStream))
                    {
                        throw new Exception("文件格式不正确");
                    }
                    byte[] typeBuff = new byte[sizeof(int)];
                    myPKG.fileStream.Read(typeBuff, 0, typeBuff.Length);
                    PKGSourceType type = (PKGSourceType)BitConverter.ToInt32(typeBuff, 0);

                    /*****将文件流里面的引用拷贝到openStream里面*******/
                    myPKG.fileStream.CopyTo(myPKG.openStream);
                    myPKG.openStream.Position = 0;
                    /*****Package打包时根据教材类型创建对应的课程类型*******/
                    myPKG.materialSource = MaterialSourceFactory.Create(myPKG);
                }
                return myPKG;
            }
            catch (Exception ex)
            {
                if (myPKG != null)
                {
                    myPKG.Dispose();
                }
                throw ex;
            }
        }
        /// <summary>
        /// 打开*.pkg課件文件
        /// </summary>
        /// <param name="path"></param>
        /// <returns></returns>
        public static MYPKGFile Open(string path, FileMode mode, FileAccess access)
        {
            try
            {
                var stream = new FileStream(path, mode, access);
                var pkg = Open(stream, mode, access);
                pkg.path = path;
                return pkg;
            }
            catch { throw; }
        }
        #endregion

        #region 标题头
        /// <summary>
        /// 头部长度
        /// </summary>
        private long HeadLength
        {
            get
            {
                if (this.headLenStream == null)
                {
                    this.openStream.Position = 0;
                    var headLengthBuff = new byte[sizeof(long)];
                    this.openStream.Read(headLengthBuff, 0, headLengthBuff.Length);
                    this.headLenStream = new MemoryStream(headLengthBuff, false);
                }
                var bytes = this.headLenStream.ToArray();
                return BitConverter.ToInt64(bytes, 0);
            }
            set
            {
                this.headLenStream?.Close();
                this.headLenStream = new MemoryStream(BitConverter.GetBytes(value), false);
            }
        }

        private MemoryStream DecyptionHeadStream { get { return this.decryptionHeadStream; } }
        /// <summary>
        /// 获取PKG头信息
        /// </summary>
        public HeadInfo HeadInfo
        {
            get
            {
                if (this.headStream == null)
                {
                    var headLength = HeadLength;
                    var headBuffer = new byte[headLength];
                    this.openStream.Position = 8;
                    this.openStream.Read(headBuffer, 0, (int)headLength);
                    this.decryptionHeadStream?.Dispose();
                    this.decryptionHeadStream = new MemoryStream(headBuffer);

                    var bytes = encryption.Decrypt(headBuffer);
                    this.headStream = new MemoryStream(bytes, false);
                }
                return this.headStream.ToHead();
            }
            set
            {
                var head = HeadInfoEx.ToBytes(value);
                this.headStream?.Close();
                this.HeadLength = head.Length;
                this.headStream = new MemoryStream(head, false);
            }
        }
        #endregion

        #region 内容
        /// <summary>
        /// 获取内容流
        /// </summary>
        public Stream Content
        {
            get
            {
                if (this.contentStream == null)
                {
                    var headLength = HeadLength;
                    var contentBuffer = new byte[openStream.Length - headLength - 8];
                    this.openStream.Position = headLength + 8;
                    this.openStream.Read(contentBuffer, 0, contentBuffer.Length);
                    var bytes = encryption.Decrypt(contentBuffer);
                    this.contentStream = new MemoryStream(bytes, false);
                }
                this.contentStream.Position = 0;
                return this.contentStream;
            }
            private set
            {
                this.contentStream?.Close();
                this.contentStream = new MemoryStream();
                value.Position = 0;
                value.CopyTo(this.contentStream);
                this.contentStream.Position = 0;
                value?.Close();
            }
        }
        #endregion
        /// <summary>
        /// 将源数据压缩至PKG
        /// </summary>
        /// <param name="path"></param>
        public void SetContentFromPath(string path)
        {
            if (string.IsNullOrEmpty(path))
            {
                throw new ArgumentNullException("path");
            }
            if (this.HeadInfo == null)
            {
                throw new Exception("headinfo is null");
            }
            try
            {
                if (this.materialSource == null)
                {
                    this.materialSource = MaterialSourceFactory.Create(this);
                }
                this.Content = this.materialSource.Package(path);
            }
            catch (Exception)
            {
                throw;
            }
        }
        /// <summary>
        /// 将源数据压缩至PKG
        /// </summary>
        /// <param name="uriList"></param>
        public void SetContentFromUriList(List<string> uriList)
        {
            if (uriList == null || uriList.Count == 0)
            {
                throw new ArgumentNullException($"uriList is null or count=0");
            }
            if (this.HeadInfo == null)
            {
                throw new Exception($"headinfo is null");
            }
            if (this.materialSource == null)
            {
                this.materialSource = MaterialSourceFactory.Create(this);
            }
            this.Content = materialSource.Package(uriList);
        }

        /// <summary>
        /// 获取缩略图
        /// </summary>
        public byte[] Thumbnail
        {
            get
            {
                try
                {
                    return this.materialSource?.ReadThumbnal();
                }
                catch (Exception ex)
                {
                    throw ex;
                }
            }
        }

        /// <summary>
        /// 另存为pkg
        /// </summary>
        /// <param name="contentStream"></param>
        public void SaveAs(MemoryStream contentStream)
        {
            try
            {
                if (this.fileStream.CanWrite == false)
                {
                    throw new Exception("file stream can't write");
                }
                if (this.headStream == null)
                {
                    throw new ArgumentNullException("head stream is null");
                }
                if (this.headLenStream == null)
                {
                    throw new ArgumentNullException("head length stream is null");
                }
                if (contentStream == null)
                {
                    throw new ArgumentNullException("content stream is null");
                }
                if (this.fileStream.CanSeek)
                {
                    this.fileStream.Position = 0;
                    this.fileStream.SetLength(0);
                }
                //写入3字节的pkg格式检查码
                this.fileStream.Write(NORTARIX_TITLE_FILE_FORMAT_SUFFIX, 0, NORTARIX_TITLE_FILE_FORMAT_SUFFIX.Length);
                //写入课件类型 4个字节
                var typeByte = BitConverter.GetBytes((int)this.HeadInfo.type);
                this.fileStream.Write(typeByte, 0, typeByte.Length);
                //加密头部
                var enHead = encryption.Encrypt(this.headStream.ToArray());
                var enHeadLenBytes = BitConverter.GetBytes((long)enHead.Length);
                //写入头部长度 8字节
                this.fileStream.Write(enHeadLenBytes, 0, enHeadLenBytes.Length);
                //写入头部
                this.fileStream.Write(enHead, 0, enHead.Length);
                var byteContent = encryption.Encrypt(contentStream.ToArray());
                //写入内容
                this.fileStream.Write(byteContent, 0, byteContent.Length);
            }
            catch (Exception ex)
            {
                this.Dispose();
                throw ex;
            }
        }
        /// <summary>
        /// 保存
        /// </summary>
        public void Save()
        {
            /*
             * 文件格式
             * ---------------------------------片头验证------+课件类型-------+头部长度--------+-------------可变的头部------------+-----------------可变的内容
             * |内部格式检查码(3字节)|课件总类型(4个字节)|头部长度(8个字节)|验证、头部信息、素材和需要记录的数据|真正要装载的Flash、PDF、WMV等等|
             * ---------------------------------------------------------+----------------------------以上这些值是加密的------------------------------
             * */
            try
            {
                if (this.fileStream.CanWrite == false)
                {
                    throw new Exception("file stream can't write");
                }
                if (this.headStream == null)
                {
                    throw new ArgumentNullException("head stream is null");
                }
                if (this.headLenStream == null)
                {
                    throw new ArgumentNullException("head length stream is null");
                }
                if (this.Content == null)
                {
                    throw new ArgumentNullException("content stream is null");
                }
                if (this.fileStream.CanSeek)
                {
                    this.fileStream.Position = 0;
                    this.fileStream.SetLength(0);
                }
                //写入3字节的pkg格式检查码
                this.fileStream.Write(NORTARIX_TITLE_FILE_FORMAT_SUFFIX, 0, NORTARIX_TITLE_FILE_FORMAT_SUFFIX.Length);
                //写入课件类型 4个字节
                var typeByte = BitConverter.GetBytes((int)this.HeadInfo.type);
                this.fileStream.Write(typeByte, 0, typeByte.Length);
                //加密头部
                var enHead = encryption.Encrypt(this.headStream.ToArray());
                var enHeadLenBytes = BitConverter.GetBytes((long)enHead.Length);
                //写入头部长度 8字节
                this.fileStream.Write(enHeadLenBytes, 0, enHeadLenBytes.Length);
                //写入头部
                this.fileStream.Write(enHead, 0, enHead.Length);
                var byteContent = encryption.Encrypt(this.contentStream.ToArray());
                //写入内容
                this.fileStream.Write(byteContent, 0, byteContent.Length);
            }
            catch (Exception ex)
            {
                this.Dispose();
                throw ex;
            }
        }

        public bool Visible
        {
            get
            {
                if (Validation == null)
                    throw new Exception("The Validation is null");
                return Validation.IsVisible(this);
            }
        }

        public bool Available
        {
            get
            {
                if (Validation == null)
                    return true;
                return Validation.IsAvailable(this);
            }
        }
        /// <summary>
        /// 获取教材的源文件
        /// </summary>
        /// <returns></returns>
        public Dictionary<string, Stream> GetOriginTitle(bool checkAvailable = true)
        {
            if (checkAvailable && Validation == null)
                throw new Exception($"The Validation is null");
            if (this.HeadInfo == null)
                throw new ArgumentNullException($"HeadInfo");
            if (this.Content == null)
            {
                throw new ArgumentNullException($"content stream is null");
            }
            if (checkAvailable)
            {
                try
                {
                    _ = Available;
                }
                catch
                {
                    throw;
                }
                Validation.Use(this);
            }
            return materialSource.SaveOriginFile();
        }
        /// <summary>
        /// 获取教材的源文件到临时文件夹
        /// </summary>
        /// <returns></returns>
        public string GetOriginTitleToTemp(string folder, bool checkAvailable = true)
        {
            if (this.HeadInfo == null)
                throw new ArgumentNullException("head is null");
            var rootFolder = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar;
            folder = Path.Combine(folder, this.HeadInfo.no);
            if (!(Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar).StartsWith(rootFolder, StringComparison.OrdinalIgnoreCase))
            {
                throw new InvalidDataException(string.Format("Invalid head number: {0}", this.HeadInfo.no));
            }
            if (!Directory.Exists(folder))
            {
                Directory.CreateDirectory(folder);
            }
            if (materialSource == null)
            {
                materialSource = MaterialSourceFactory.Create(this);
            }
            var dict = GetOriginTitle(checkAvailable);
            var fileList = new List<string>();
            var fullname = "";
            var baseFolder = Path.GetFullPath(folder).TrimEnd(Path.DirectorySeparatorChar, Path.AltDirectorySeparatorChar) + Path.DirectorySeparatorChar;
            foreach (var kv in dict)
            {
                fullname = Path.Combine(folder, kv.Key.TrimStart('\\', '/'));
                if (!Path.GetFullPath(fullname).StartsWith(baseFolder, StringComparison.OrdinalIgnoreCase))
                {
                    throw new InvalidDataException(string.Format("Invalid entry name: {0}", kv.Key));
                }
                using (var stream = new FileStream(fullname, FileMode.Create, FileAccess.Write))
                {
                    fileList.Add(fullname);
                    kv.Value.CopyTo(stream);
                    kv.Value?.Close();
                }
            }
            var filterMainFile = materialSource.FilterMainFile(fileList);
            if (filterMainFile == null)
                return fullname;
            else
                return filterMainFile;

        }

        public void Dispose()
        {
            this.fileStream?.Close();
            this.openStream?.Close();
            this.decryptionHeadStream?.Close();
            this.headLenStream?.Close();
            this.headStream?.Close();
            this.contentStream?.Close();
        }
    }

#if MYPKG_SECOND_COPIES // never defined: these classes are built from PPTSource.cs, VideoSource.cs and VirtualSetSource.cs
    internal class PPTSource : IMaterialSource
    {
        private MYPKGFile myTitleFile;

        public PPTSource(MYPKGFile myTitleFile)
        {
            this.myTitleFile = myTitleFile;
        }

        public string FilterMainFile(List<string> urlList)
        {
            return null;
        }

        public Stream Package(string path)
        {
            if (string.IsNullOrEmpty(path))
            {
                throw new ArgumentNullException("path为nul或空");
            }
            else
            {
                return Tools.StreamUtil.ReadFromUri(path);
            }
        }

        public Stream Package(List<string> uriList)
        {
            if (uriList.Count != 1) throw new Exception("课件只能提交一个文件");
            return Package(uriList[0]);
        }



        public byte[] ReadThumbnal()
        {
            return new byte[0];
        }

        public Dictionary<string, Stream> SaveOriginFile()
        {
            MemoryStream stream = new MemoryStream();
            myTitleFile.Content.CopyTo(stream);
            stream.Position = 0;
            return new Dictionary<string, Stream> { { myTitleFile.HeadInfo.no + myTitleFile.HeadInfo.ext, stream } };
        }
    }

    internal class VideoSource : IMaterialSource
    {
        private MYPKGFile myTitleFile;

        public VideoSource(MYPKGFile myTitleFile)
        {
            this.myTitleFile = myTitleFile;
        }

        public string FilterMainFile(List<string> urlList)
        {
            return null;
        }

        public Stream Package(string path)
        {
            if (string.IsNullOrEmpty(path))
            {
                throw new ArgumentNullException("path为nul或空");
            }
            else
            {
                return Tools.StreamUtil.ReadFromUri(path);
            }
        }

        public Stream Package(List<string> uriList)
        {
            if (uriList.Count != 1) throw new Exception("视频只能提交一个文件");
            return Package(uriList[0]);
        }

        public byte[] ReadThumbnal()
        {
            return new byte[0];
        }

        public Dictionary<string, Stream> SaveOriginFile()
        {
            MemoryStream stream = new MemoryStream();
            myTitleFile.Content.CopyTo(stream);
            stream.Position = 0;
            return new Dictionary<string, Stream> { { myTitleFile.HeadInfo.no + myTitleFile.HeadInfo.ext, stream } };
        }
    }

    internal class VirtualSetSource : IMaterialSource
    {
        public MYPKGFile MyTitleFile { get; private set; }

        public VirtualSetSource(MYPKGFile file)
        {
            MyTitleFile = file;
        }

        public Stream Package(string path)
        {
            return this.Package(new List<string> { path });
        }

        public Stream Package(List<string> uriList)
        {
            Dictionary<Uri, Stream> dictStream = new Dictionary<Uri, Stream>();
            foreach (var item in (uriList ?? new List<string>()))
            {
                dictStream.Add(Tools.ZipUtil.CreatePartUri(new Uri("/" + Tools.PathUtil.GetLastSubPath(item), UriKind.Relative)), new MemoryStream(File.ReadAllBytes(item)));
            }
            MemoryStream m_Stream = new MemoryStream();
            using (var ms = Tools.ZipUtil.CompressZip(dictStream))
            {
                ms.CopyTo(m_Stream);
            }
            m_Stream.Position = 0;
            foreach (var item in dictStream)
            {
                try
                {
                    item.Value.Dispose();
                }
                catch { }
            }
            return m_Stream;
        }

        public byte[] ReadThumbnal()
        {
            byte[] bytes;
            using (var m_Stream = saveZipStream())
            {
                using (var stream = Tools.ZipUtil.ReadFromZip(m_Stream, path => path.EndsWith("thumbnail.jpg", StringComparison.OrdinalIgnoreCase)))
                {
                    if (stream == null)
                        throw new FileNotFoundException("找不到缩略图");
                    bytes = (stream as MemoryStream).ToArray();
                    stream.Close();
                }
            }
            return bytes;
        }

        public Dictionary<string, Stream> SaveOriginFile()
        {
            Dictionary<string, Stream> dict = new Dictionary<string, Stream>();
            foreach (var kv in Tools.ZipUtil.UnZip(MyTitleFile.Content))
            {
                dict.Add(kv.Key.ToString(), kv.Value);
            }
            return dict;
        }

        private Stream saveZipStream()
        {
            MemoryStream m_Stream = new MemoryStream();
            MyTitleFile.Content.CopyTo(m_Stream);
            m_Stream.Position = 0;
            return m_Stream;
        }

        public string FilterMainFile(List<string> uriList)
        {
            if (uriList.Count > 1)
            {
                var list = from u in uriList where u.ToLower().EndsWith("config.xml", StringComparison.OrdinalIgnoreCase) select u;
                if (list.Count() == 0)
                    throw new FileNotFoundException($"没有找到config.xml文件");
                if (list.Count() > 1)
                    throw new Exception("请明确config.xml文件");
                return list.First();
            }
            else
            {
                return uriList.First();
            }
        }
    }
#endif

    public class XAMLFiles : IDisposable
    {
        /// <summary>
        /// 是否倍压缩PKG
        /// </summary>
        public bool Compress { get; private set; }

        public List<XAMLFile> AllXAMLFile { get; private set; }

        /// <summary>
        /// 主文件
        /// </summary>
        public XAMLFile MainFile
        {
            get
            {
                var list = AllXAMLFile.Where(f => f.IsMainFile);
                if (list.Count() == 0) throw new Exception($"找不到.xaml文件");
                return list.First();
            }
        }

        /// <summary>
        /// 缩略图
        /// </summary>
        public XAMLFile ThumbnailFile
        {
            get
            {
                var list = AllXAMLFile.Where(f => f.IsThumbnail);
                if (list.Count() == 0) throw new Exception("找不到缩略图");
                return list.First();
            }
        }

        /// <summary>
        /// 获取资源文件
        /// </summary>
        public List<XAMLFile> ResourceFile
        {
            get
            {
                return AllXAMLFile.Where(f => f.IsResource).ToList();
            }
        }

        private XAMLFiles()
        {
            AllXAMLFile = new List<XAMLFile>();
        }

        public static XAMLFiles CreateCompressPackage(List<string> uriList)
        {
            XAMLFiles body = new XAMLFiles();
            foreach (var uri in uriList)
            {
                var file = new XAMLFile(uri);
                body.AllXAMLFile.Add(file);
            }
            body.Compress = true;
            if (Tools.CollectionUtil.HasRepeat(body.AllXAMLFile, out List<XAMLFile> repeatList))
            {
                var names = string.Join(",", repeatList);
                throw new Exception(string.Format(@"具有{0}相同文件", names));
            }
            return body;
        }

        public static XAMLFiles CreateUnCompressPackage(Dictionary<Uri, Stream> uriStreamDict)
        {
            XAMLFiles body = new XAMLFiles();
            foreach (var kv in uriStreamDict)
            {
                var uri = kv.Key;
                var stream = kv.Value;
                var file = new XAMLFile(uri, stream);
                body.AllXAMLFile.Add(file);
            }
            body.Compress = false;
            return body;
        }

        #region Replace
        /// <summary>
        /// 替换xaml的src的源文件
        ///     压缩的话只保留资源文件名
        ///     非压缩的话是将资源文件写到临时文件夹里面替换
        /// </summary>
        public void ReplaceSource()
        {
            XElement rootNode = XElement.Load(MainFile.Stream);
            MemoryStream stream;
            if (Compress)
            {
                RecursiveReplaceSource(rootNode);
            }
            else
            {
                var list = ResourceFile;
                var tempFolder = Guid.NewGuid().ToString();//给资源生成一个唯一锚点的临时文件夹
                var folder = Path.Combine(MYPKGFile.Temp_Folder, tempFolder);
                Tools.FileUtil.CreateFolderIfNotExist(folder);
                foreach (var item in list)
                {
                    var fileName = $"{item.Name}{item.Extension}";
                    var filePath = Path.Combine(folder, fileName);
                    Tools.FileUtil.Delete(filePath, false);
                    using (FileStream fs = new FileStream(filePath, FileMode.Create, FileAccess.Write))
                    {
                        item.Stream.CopyTo(fs);
                    }
                }
                RecursiveReplaceSource(rootNode, folder);
            }
            stream = new MemoryStream();
            rootNode.Save(stream);
            stream.Position = 0;
            MainFile.Stream = stream;
        }

        private void RecursiveReplaceSource(XElement element, string folder = "")
        {
            if (element.HasAttributes)
            {
                XAttribute attr = element.Attribute("Source");
                if (attr != null)
                {
                    attr.Value = Tools.PathUtil.GetLastSubPath(attr.Value);
                    var list = from r in ResourceFile
                               where (r.Name + r.Extension).ToLower() == attr.Value.ToLower()
                               select r;
                    if (list.Count() == 0) throw new Exception(string.Format("缺少{0}资源文件", attr.Value ?? ""));
                    if (Compress == false)
                    {
                        var res = list.First();
                        attr.Value = Path.Combine(folder, $"{res.Name}{res.Extension}");
                    }
                }
            }
            if (element.HasElements)
            {
                foreach (var el in element.Elements())
                {
                    RecursiveReplaceSource(el, folder);
                }
            }
        }
        #endregion

        public void Dispose()
        {
            if (AllXAMLFile.Count > 0)
            {
                foreach (var file in AllXAMLFile)
                {
                    file.Dispose();
                }
            }
        }

        /// <summary>
        /// xaml+资源
        /// </summary>
        public class XAMLFile : IDisposable
        {
            private Stream stream;

            /// <summary>
            /// 是否是主xaml文件
            /// </summary>
            public bool IsMainFile { get; private set; }
            /// <summary>
            /// 以.xaml.jpg结尾的文件代表缩略图
            /// </summary>
            public bool IsThumbnail { get; private set; }
            /// <summary>
            /// 是否是资源文件
            /// </summary>
            public bool IsResource { get; private set; }
            public string Uri { get; private set; }
            public string Name { get; private set; }
            public string Extension { get; private set; }
            public Stream Stream
            {
                get
                {
                    if (this.stream != null && this.stream is MemoryStream)
                        this.stream.Position = 0;
                    return stream;
                }
                set { stream = value; }
            }
            private XAMLFile(string uri, Stream stream)
            {

                Uri = uri;
                Name = Path.GetFileNameWithoutExtension(uri);//不包括扩展名
                Extension = Uri.IndexOf(".xaml.jpg") > 0 ? ".xaml.jpg" : Path.GetExtension(uri);
                if (stream == null || stream.Length == 0)
                {
                    throw new Exception(string.Format("读取{0}流失败", Uri));
                }
                this.stream = stream;
                IsMainFile = Extension == ".xaml";
                IsThumbnail = Extension == ".xaml.jpg";
                IsResource = !(IsMainFile || IsThumbnail);
            }

            internal XAMLFile(string uri) : this(uri, Tools.StreamUtil.ReadFromUri(uri)) { }

            internal XAMLFile(Uri uri, Stream stream) : this(uri.ToString(), stream) { }

            public override bool Equals(object obj)
            {
                return obj != null && GetType() == obj.GetType() && this.ToString().Equals(obj.ToString());
            }

            public override int GetHashCode()
            {
                return this.ToString().GetHashCode();
            }

            public override string ToString()
            {
                return $"{Name}{Extension}".ToString();
            }

          
            public void Dispose()
            {
                stream?.Close();
                stream = null;
            }
        }
    }

}
