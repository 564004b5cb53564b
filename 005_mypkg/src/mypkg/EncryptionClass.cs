/*
 * Declares contracts for byte-array encryption and for package access checks, plus enums
 * describing how access expires and whether a package is free or paid.
 */
using System;
using System.Security.Cryptography;

namespace mypkg
{
    public interface Encryption
    {
        byte[] Encrypt(byte[] source); //加密
        byte[] Decrypt(byte[] source); //解密
    }

    public enum ExpireMode
    {
        DateTime,       //日期
        NumberOfUse,    //次数
        Trial,          //试用
    }

    public enum GetMode
    {
        Free,           //免费
        Pay,            //付费
    }

    public interface Validation
    {
        bool IsVisible(MYPKGFile file);
        bool IsAvailable(MYPKGFile file);
        bool IsAvailable(HeadInfo head);
        void Use(MYPKGFile file);
    }
}
