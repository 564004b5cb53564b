/*
 * Declares entry points into the native ShareMemory.dll for a named shared-memory region that
 * holds an agreed structure and picture data. It also holds a list of WcgItem entries that
 * round-trips through Newtonsoft.Json. The native calls take the handle from Connect or Open as
 * their first argument. Data goes in and out through raw IntPtr buffers, so the caller must supply
 * memory whose layout matches what the native side expects.
 */
using System;
using System.Collections.Generic;
using System.Runtime.InteropServices;
using Newtonsoft.Json;



namespace XAMLTitle
{
    /// <summary>
    /// CharSet.Auto marshals the name strings as Unicode on current Windows. SetLastError lets a
    /// caller read the native error code with Marshal.GetLastWin32Error right after a failed call.
    /// </summary>
    class ShareMemoryEx
    {
        ////创建成功，返回共享内存对象句柄HSM，否则返回零。如果当前连接中已经存在该名称结构，则连接。
        [DllImport("ShareMemory.dll", CharSet = CharSet.Auto, EntryPoint = "Connect", SetLastError = true)]
        public static extern IntPtr Connect(string name);
        //打开共享内存，成功返回一个句柄HSM。否则返回零。新创建的共享内存将全部设置为零
        [DllImport("ShareMemory.dll", CharSet = CharSet.Auto, EntryPoint = "Open", SetLastError = true)]
        public static extern IntPtr Open(string name, Int32 width, Int32 height, Int32 stride);
        //释放共享内存，可用当成类的析构函数，自动释放所有它类的变量。成功返回TRUE否则返回false
        [DllImport("ShareMemory.dll", CharSet = CharSet.Auto, EntryPoint = "Close", SetLastError = true)]
        public static extern bool Close(IntPtr hSM);
        //检查是否已经开启了共享内存，如果已开启返回true，否则返回false
        [DllImport("ShareMemory.dll", CharSet = CharSet.Auto, EntryPoint = "IsOpened", SetLastError = true)]
        public static extern bool IsOpened(IntPtr hSM);
        //将约定的结构体写入共享内存中
        [DllImport("ShareMemory.dll", CharSet = CharSet.Auto, EntryPoint = "WriteShareInfo", SetLastError = true)]
        public static extern bool WriteShareInfo(IntPtr hSM, IntPtr pShareInfo);


        //将约定的结构体从共享内存中读出到变量中
        [DllImport("ShareMemory.dll", CharSet = CharSet.Auto, EntryPoint = "ReadShareInfo", SetLastError=true)]
        public static extern bool ReadShareInfo(IntPtr hSM, IntPtr pShareInfo);

        //将图像写入共享内存中
        [DllImport("ShareMemory.dll", CharSet = CharSet.Auto, EntryPoint = "WritePicture", SetLastError=true)]
        public static extern bool WritePicture(IntPtr hSM, IntPtr pPicData);

        //将图像从共享内存中读出到变量中
        [DllImport("ShareMemory.dll", CharSet = CharSet.Auto, EntryPoint = "ReadPicture", SetLastError = true)]
        public static extern bool ReadPicture(IntPtr hSM, IntPtr pPicData);

        //清空共享内存的图像读取的位置，重新回到初始位置
        [DllImport("ShareMemory.dll", CharSet = CharSet.Auto, EntryPoint = "ClearPicture", SetLastError = true)]
        public static extern bool ClearPicture(IntPtr hSM);
    }

    class WcgProp
    {
        /// <summary>
        /// Initialized so callers and ToJosnString see an empty list rather than null before any
        /// load.
        /// </summary>
        public List<WcgItem> Items = new List<WcgItem>();

        public string ToJosnString()
        {
            // Serializes just the list, so an empty one yields "[]", the array shape
            // FromJosnString reads back.
            return JsonConvert.SerializeObject(Items);
        }

        public void FromJosnString(string sJson)
        {
            Items.Clear();
            // Assigns a new list instead of refilling the old one, so references taken earlier
            // keep the cleared list. A JSON literal null leaves Items null.
            Items = JsonConvert.DeserializeObject<List<WcgItem>>(sJson);
        }

    }
}
