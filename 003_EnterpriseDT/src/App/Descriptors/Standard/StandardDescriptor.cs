/*
 * Wraps seven values captured at construction and produces a standard result from them; Size
 * returns the stored size, and Get passes all seven values, in constructor order, to a new result.
 */
namespace App.Descriptors.Standard
{
    internal sealed class StandardDescriptor : Ssh.Buffers.IBufferSource
    {
        /// <summary>
        /// No argument is checked, so any size, including zero or negative, is kept as given.
        /// </summary>
        internal StandardDescriptor(bool flag, int size, uint first, uint second, int third, int fourth, uint fifth)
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
            return new DescriptorResults.DescriptorResult.StandardResult(flagValue, sizeValue, firstValue, secondValue, thirdValue, fourthValue, fifthValue);
        }

        /// <summary>
        /// All seven fields are readonly and assigned only in the constructor, so an instance never
        /// changes after creation.
        /// </summary>
        private readonly bool flagValue;

        private readonly int sizeValue;

        private readonly uint firstValue;

        private readonly uint secondValue;

        private readonly int thirdValue;

        private readonly int fourthValue;

        private readonly uint fifthValue;
    }
}
