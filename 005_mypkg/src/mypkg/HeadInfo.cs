namespace mypkg
{
    /// <summary>
    /// 头部用于描述文件信息
    /// </summary>
    public class HeadInfo
    {
        /// <summary>
        /// 编号
        /// </summary>
        public string no { get; set; }

        /// <summary>
        /// 后缀扩展名
        /// </summary>
        public string ext { get; set; }


        /// <summary>
        /// 类型
        /// </summary>
        public PKGSourceType type { get; set; }
   
        /// <summary>
        /// 所属分组
        /// </summary>
        public string group { get; set; }

     
        /// <summary>
        /// 名称
        /// </summary>
        public string name { get; set; }

       

        /// <summary>
        /// 作者Id
        /// </summary>
        public string authorId { get; set; }

    
        /// <summary>
        /// 作者
        /// </summary>
        public string author { get; set; }

        /// <summary>
        /// 获取方式
        /// </summary>
        public GetMode getMode { get; set; }

       

        /// <summary>
        /// 购买，租赁的价格
        /// </summary>
        public decimal price { get; set; }

      
        /// <summary>
        /// 过期模式
        /// </summary>
        public ExpireMode expireMode { get; set; }




        /// <summary>
        /// 如果是专属用户,绑定用户的UserID
        /// </summary>
        public string bindingUid { get; set; }

      

        /// <summary>
        /// 所有文件上传的时间
        /// </summary>
        public long uploadTime { get; set; }

        /// <summary>
        /// 所有文件下载的时间
        /// </summary>
        public long downTime { get; set; }

        /// <summary>
        /// 可直接使用的时间
        /// </summary>
        public long validTime { get; set; }

        /// <summary>
        /// 过期时间
        /// </summary>
        public long expireTime { get; set; }

        /// <summary>
        /// 使用次数，每次使用都会修改头文件  SaveAsync
        /// </summary>
        public int useCount { get; set; }

        /// <summary>
        /// 最大使用次数(默认无限制-1)
        /// </summary>
        public int maxUseCount { get; set; }


        /// <summary>
        /// 来源，比如http；sync
        /// </summary>
        public string uri { get; set; }

        /// <summary>
        /// 额外信息json格式的字符串
        /// </summary>
        public string extraData { get; set; }

        /// <summary>
        /// 克隆
        /// </summary>
        /// <returns></returns>
        public HeadInfo Clone() { return (HeadInfo)this.MemberwiseClone(); }

        public override string ToString()
        {
            return $"读取信息如下：\n编号:{no}\n类型:{type}\n所属分组:{group}\n字幕名称:{name}\n作者id:{authorId}\n作者:{author}\n获取方式:{getMode}\n价格:{price}\n过期方式:{expireMode}\n绑定的用户id:{bindingUid}\n下载时间:{downTime}\n有效时间:{validTime}\n过期时间:{expireTime}\n使用次数:{useCount}\n最大使用次数:{maxUseCount}\n来源:{uri}\n预留:{extraData}\n";
        }
    }
}
