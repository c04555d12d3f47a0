using System;

namespace LORLALIN
{
    /// <summary>
    /// Progress description.
    /// </summary>
    public class ProgressDesc
    {
        /// <summary>
        /// Gets or sets the progress text.
        /// </summary>
        public string Text { get; set; }

        /// <summary>
        /// Gets or sets the minimum value.
        /// </summary>
        public int Minimum { get; set; }

        /// <summary>
        /// Gets or sets the maximum value.
        /// </summary>
        public int Maximum { get; set; }

        /// <summary>
        /// Gets or sets the current value.
        /// </summary>
        public int Current { get; set; }

        /// <summary>
        /// Gets the progress ratio (0 to 1).
        /// </summary>
        public double Percentage
        {
            get
            {
                // The range is worked out in double so that the division keeps its fraction.
                double range = Maximum - Minimum;
                double position = Current - Minimum;
                if (range != 0d)
                {
                    // The ratio is not clamped: a Current outside the range gives a value below 0
                    // or above 1, and an inverted range flips the sign.
                    return position / range;
                }
                // An empty range, where Minimum equals Maximum, counts as complete, which avoids
                // dividing by zero.
                return 1d;
            }
        }

        /// <summary>
        /// Initialized new instance of ProgressDesc class.
        /// </summary>
        public ProgressDesc()
        {
            Minimum = 0;
            Maximum = 100;
            Current = 0;
        }

        /// <summary>
        /// Initialized new instance of ProgressDesc class.
        /// </summary>
        /// <param name="minimum">Minimum value.</param>
        /// <param name="maximum">Maximum value.</param>
        public ProgressDesc(int minimum, int maximum) : this()
        {
            // This calls the default constructor first, then replaces its 0 to 100 range, and
            // starts Current at the minimum.
            Minimum = minimum;
            Maximum = maximum;
            Current = minimum;
        }

        /// <summary>
        /// Initialized new instance of ProgressDesc class.
        /// </summary>
        /// <param name="minimum">Minimum value.</param>
        /// <param name="maximum">Maximum value.</param>
        /// <param name="current">Current value.</param>
        public ProgressDesc(int minimum, int maximum, int current) : this(minimum, maximum)
        {
            Current = current;
        }

        /// <summary>
        /// Initialized new instance of ProgressDesc class.
        /// </summary>
        /// <param name="minimum">Minimum value.</param>
        /// <param name="maximum">Maximum value.</param>
        /// <param name="text">Progress text.</param>
        public ProgressDesc(int minimum, int maximum, string text) : this(minimum, maximum)
        {
            Text = text;
        }

        /// <summary>
        /// Initialized new instance of ProgressDesc class.
        /// </summary>
        /// <param name="minimum">Minimum value.</param>
        /// <param name="maximum">Maximum value.</param>
        /// <param name="current">Current value.</param>
        /// <param name="text">Progress text.</param>
        public ProgressDesc(int minimum, int maximum, int current, string text) : this(minimum, maximum, current)
        {
            Text = text;
        }

        /// <summary>
        /// Set the minimum value and keep the other values consistent.
        /// </summary>
        /// <param name="minimum">Minimum value.</param>
        public void SafeSetMinimum(int minimum)
        {
            // Raising the minimum drags Maximum and Current up with it, so Minimum <= Current <=
            // Maximum holds afterwards.
            Minimum = minimum;
            if (Minimum > Maximum)
            {
                Maximum = Minimum;
            }
            if (Current < Minimum)
            {
                Current = Minimum;
            }
        }

        /// <summary>
        /// Set the maximum value and keep the other values consistent.
        /// </summary>
        /// <param name="maximum">Maximum value.</param>
        public void SafeSetMaximum(int maximum)
        {
            // Lowering the maximum pulls Minimum and Current down, so the ordering still holds.
            Maximum = maximum;
            if (Minimum > Maximum)
            {
                Minimum = Maximum;
            }
            if (Current > Maximum)
            {
                Current = Maximum;
            }
        }

        /// <summary>
        /// Set the current value and widen the range if needed.
        /// </summary>
        /// <param name="current">Current value.</param>
        public void SafeSetCurrent(int current)
        {
            // Here the range is widened to fit Current instead of clamping Current; setting 150 on
            // a 0 to 100 range gives 0 to 150.
            Current = current;
            if (Current < Minimum)
            {
                Minimum = Current;
            }
            if (Current > Maximum)
            {
                Maximum = Current;
            }
        }

        public override string ToString()
        {
            var range = Maximum - Minimum;
            var position = Current - Minimum;
            // For the range 10 to 60 with Current 35, the text is "25/50 (50%)"; N0 rounds the
            // percentage and uses the culture's group separator.
            return string.Format("{0:N0}/{1:N0} ({2:N0}%)", position, range, Percentage * 100d);
        }
    }
}
