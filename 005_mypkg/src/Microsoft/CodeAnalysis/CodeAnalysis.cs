/*
 * Defines the nullable-annotation attribute types in System.Runtime.CompilerServices as internal
 * classes, plus an empty EmbeddedAttribute marker. NullableAttribute holds one flag per annotated
 * type position, and NullableContextAttribute holds a single flag for a whole scope.
 */
using System;

namespace Microsoft.CodeAnalysis
{
    internal sealed class EmbeddedAttribute : System.Attribute
    {
    }
}

namespace System.Runtime.CompilerServices
{
    // nullable attributes
    [AttributeUsage(
        AttributeTargets.Class |
        AttributeTargets.Property |
        AttributeTargets.Field |
        AttributeTargets.Event |
        AttributeTargets.Parameter |
        AttributeTargets.ReturnValue |
        AttributeTargets.GenericParameter,
        AllowMultiple = false,
        Inherited = false)]
    internal sealed class NullableAttribute : Attribute
    {
        // Stores byte[] or byte value.
        public readonly byte[] NullableFlags;

        public NullableAttribute(byte value)
        {
            // A single byte is wrapped in a one-element array, so both constructors expose their
            // flags through the same array field.
            NullableFlags = new[] { value };
        }

        public NullableAttribute(byte[] value)
        {
            // The array is stored as given and is not copied.
            NullableFlags = value;
        }
    }

    [AttributeUsage(AttributeTargets.Class | AttributeTargets.Struct | AttributeTargets.Method | AttributeTargets.Interface | AttributeTargets.Delegate, AllowMultiple = false, Inherited = false)]
    internal sealed class NullableContextAttribute : Attribute
    {
        public readonly byte Flag;

        public NullableContextAttribute(byte value)
        {
            Flag = value;
        }
    }
}
