/*
 * Holds seven values fixed at construction and returns them as a compact result: Size reports the
 * stored size, and Get packs all stored values, in constructor order, into a new result object.
 */
namespace App.Descriptors.Compact
{
    internal sealed class CompactDescriptor : Ssh.Buffers.IBufferSource
    {
        /// <summary>
        /// Stores every argument unchecked, so a negative or zero size reaches Size and Get
        /// unchanged.
        /// </summary>
        internal CompactDescriptor(bool flag, int size, uint first, uint second, int third, int fourth, uint fifth)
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
            // Builds a new result on each call; the fields are readonly, so every call carries
            // identical values.
            return new DescriptorResults.DescriptorResult.CompactResult(flagValue, sizeValue, firstValue, secondValue, thirdValue, fourthValue, fifthValue);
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
