namespace mypkg
{
    /// <summary>
    /// 默认的授权验证
    /// </summary>
    public class DefaultValidation : mypkg.Validation
    {
        string uid = string.Empty;

        public DefaultValidation(string uid)
        {
            this.uid = uid;
        }

        /// <summary>
        /// 文件是否可用 与 IsVisible 不同的是：通过了合法性验证，不过处于各种原因可能暂时不可用
        /// </summary>
        /// <param name="file"></param>
        /// <returns></returns>
        public bool IsAvailable(MYPKGFile file)
        {
            return true;
        }

        /// <summary>
        /// 文件单纯是否可用，与是否合法无关
        /// </summary>
        /// <param name="head"></param>
        /// <returns></returns>
        public bool IsAvailable(HeadInfo head)
        {
            return true;
        }

        /// <summary>
        /// 是否可见
        /// </summary>
        /// <param name="file"></param>
        /// <returns></returns>
        public bool IsVisible(MYPKGFile file)
        {
            return true;
        }

        public void Use(MYPKGFile file)
        {

        }
    }
}
