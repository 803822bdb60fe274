/*
 * Keeps seven values set once in the constructor and turns them into an extended result on
 * request; Size exposes the stored size, and Get copies all seven values, in constructor order,
 * into a new result.
 */
namespace App.Descriptors.Extended
{
    internal sealed class ExtendedDescriptor : Ssh.Buffers.IBufferSource
    {
        /// <summary>
        /// Although public, this constructor is reachable only inside the assembly because the
        /// class is internal; arguments are stored without validation.
        /// </summary>
        public ExtendedDescriptor(bool flag, int size, uint first, uint second, int third, int fourth, uint fifth)
        {
            flagValue = flag;
            sizeValue = size;
            firstValue = first;
            secondValue = second;
            thirdValue = third;
            fourthValue = fourth;
            fifthValue = fifth;
        }

        public int Size => sizeValue;

        /// <summary>
        /// Returns the value.
        /// </summary>
        public DescriptorResults.DescriptorResult Get()
        {
            // A fresh result is created per call, and the readonly fields mean repeated calls
            // always match.
            return new DescriptorResults.DescriptorResult.ExtendedResult(flagValue, sizeValue, firstValue, secondValue, thirdValue, fourthValue, fifthValue);
        }

        private readonly bool flagValue;

        private readonly int sizeValue;

        private readonly uint firstValue;

        private readonly uint secondValue;

        private readonly int thirdValue;

        private readonly int fourthValue;

        private readonly uint fifthValue;
    }
}
