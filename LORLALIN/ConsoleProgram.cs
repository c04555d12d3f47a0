using System;
using System.Collections.Generic;
using System.Linq;

namespace LORLALIN
{
    /// <summary>
    /// Provides functionality for building your tiny console programs.
    /// </summary>
    public class ConsoleProgram
    {
        /// <summary>
        /// Helper method to truncate a long message which is single line only.
        /// </summary>
        /// <param name="format">Message format.</param>
        /// <param name="arg0">Format parameters.</param>
        /// <returns>Single line string which truncated if it was too long.</returns>
        private static string GetSingleString(string format, params object[] arg0)
        {
            // Prepare long string
            var message = string.Format(format, arg0);

            // Truncate the string if it exceed the console size
            if (message.Length > 79)
            {
                // Remove any excess characters in the middle, until the string length is 79 (with 3 dots)
                while (message.Length > 76) message = message.Remove(message.Length / 2, 1);
                // With 76 characters left, inserting three dots brings the line to exactly 79, and
                // removing from the middle keeps both the start and the end of the message
                // readable.
                message = message.Insert(message.Length / 2, "...");
            }

            // Return the result
            return message;
        }

        /// <summary>
        /// To say something.
        /// </summary>
        /// <param name="format">Message format.</param>
        /// <param name="arg0">Format parameters.</param>
        protected static void Say(string format, params object[] arg0)
        {
            // Set color to white and write the message
            Console.ForegroundColor = ConsoleColor.White;
            // The single-line writers and the Exception overloads pass their finished text as an
            // argument, so braces in it are printed as they are.
            Console.WriteLine(string.Format(format, arg0));
            // Resetting the color after every message keeps the next output, including input the
            // user types, from picking up this color.
            Console.ResetColor();
        }

        /// <summary>
        /// To say something in a single line, will be truncated if it's too long.
        /// </summary>
        /// <param name="format">Message format.</param>
        /// <param name="arg0">Format parameters.</param>
        protected static void SaySingle(string format, params object[] arg0) =>
            Say("{0}", GetSingleString(format, arg0));

        /// <summary>
        /// To tell the current progress or current state.
        /// </summary>
        /// <param name="format">Message format.</param>
        /// <param name="arg0">Format parameters.</param>
        protected static void State(string format, params object[] arg0)
        {
            // Set color to gray and write the message
            Console.ForegroundColor = ConsoleColor.Gray;
            // Gray marks progress and state lines, so they stand apart from the white text written
            // by Say.
            Console.WriteLine(string.Format(format, arg0));
            Console.ResetColor();
        }

        /// <summary>
        /// To tell the current progress or current state in a single line, will be truncated if it's too long.
        /// </summary>
        /// <param name="format">Message format.</param>
        /// <param name="arg0">Format parameters.</param>
        protected static void StateSingle(string format, params object[] arg0) =>
            State("{0}", GetSingleString(format, arg0));

        /// <summary>
        /// To tell about something that's has been succeed.
        /// </summary>
        /// <param name="format">Message format.</param>
        /// <param name="arg0">Format parameters.</param>
        protected static void Succeed(string format, params object[] arg0)
        {
            // Set color to green and write the message
            Console.ForegroundColor = ConsoleColor.Green;
            // Green marks success; like the other writers, literal braces in the format need
            // doubling.
            Console.WriteLine(string.Format(format, arg0));
            Console.ResetColor();
        }

        /// <summary>
        /// Tell about something that's has been succeed in a single line, will be truncated if it's too long.
        /// </summary>
        /// <param name="format">Message format.</param>
        /// <param name="arg0">Format parameters.</param>
        protected static void SucceedSingle(string format, params object[] arg0) =>
            Succeed("{0}", GetSingleString(format, arg0));

        /// <summary>
        /// To warn about something.
        /// </summary>
        /// <param name="format">Message format.</param>
        /// <param name="arg0">Format parameters.</param>
        protected static void Warn(string format, params object[] arg0)
        {
            // Set color to yellow and write the message
            Console.ForegroundColor = ConsoleColor.Yellow;
            // Yellow marks warnings, which leave the program running, unlike the red output
            // written by Fail.
            Console.WriteLine(string.Format(format, arg0));
            Console.ResetColor();
        }

        /// <summary>
        /// To warn about something in a single line, will be truncated if it's too long.
        /// </summary>
        /// <param name="format">Message format.</param>
        /// <param name="arg0">Format parameters.</param>
        protected static void WarnSingle(string format, params object[] arg0) =>
            Warn("{0}", GetSingleString(format, arg0));

        /// <summary>
        /// To tell about something that go wrong.
        /// </summary>
        /// <param name="format">Message format.</param>
        /// <param name="arg0">Format parameters.</param>
        protected static void Fail(string format, params object[] arg0)
        {
            // Set color to red and write the message
            Console.ForegroundColor = ConsoleColor.Red;
            // Red marks failures; the overloads that take an Exception pass only its Message, so
            // the stack trace is never shown.
            Console.WriteLine(string.Format(format, arg0));
            Console.ResetColor();
        }

        /// <summary>
        /// To tell about something that go wrong in a single line, will be truncated if it's too long.
        /// </summary>
        /// <param name="format">Message format.</param>
        /// <param name="arg0">Format parameters.</param>
        protected static void FailSingle(string format, params object[] arg0) =>
            Fail("{0}", GetSingleString(format, arg0));

        /// <summary>
        /// To tell about a fatal exception and then the program should be stopped after that.
        /// </summary>
        /// <param name="ex">The exception.</param>
        protected static void Fail(Exception ex) =>
            Fail("{0}", ex.Message);

        /// <summary>
        /// To tell about a fatal exception and then the program should be stopped after that in a single line, will be truncated if it's too long.
        /// </summary>
        /// <param name="ex">The exception.</param>
        protected static void FailSingle(Exception ex) =>
            FailSingle("{0}", ex.Message);

        /// <summary>
        /// To ask the user about something.
        /// </summary>
        /// <param name="question">The question.</param>
        /// <param name="allowedChars">The allowed chars for the answer.</param>
        /// <returns>The answer.</returns>
        protected static char Ask(string question, char[] allowedChars = null)
        {
            // Set color to cyan, 
            Console.ForegroundColor = ConsoleColor.Cyan;
            // Write instead of WriteLine keeps the key the user presses on the same line as the
            // prompt.
            Console.Write(question + " > ");

            // Wait for keystroke
            var keyInfo = Console.ReadKey();

            // Read the answer's key
            Console.ResetColor();
            // ReadKey echoes the key that was pressed, so the answer already shows after the
            // prompt.
            var result = keyInfo.KeyChar;

            // Validate allowed char, recursively ask until get the valid answer
            if (allowedChars != null && !allowedChars.Contains(keyInfo.KeyChar))
            {
                // The line break moves the error text off the prompt line, where the rejected key
                // was echoed.
                Console.WriteLine("");
                // The message shown is the default message of ArgumentOutOfRangeException, which
                // does not name the keys that are allowed.
                Fail(new ArgumentOutOfRangeException());
                // Each invalid key adds one level of recursion, so a long run of wrong keys makes
                // the call stack deeper; an allowed set that is empty rejects every key and the
                // prompt never ends.
                result = Ask(question, allowedChars);
            }
            // When allowedChars is null, any key is accepted, including keys with no printable
            // character.
            return result;
        }

        /// <summary>
        /// To ask the user about something and the answer is string.
        /// </summary>
        /// <param name="question">The question.</param>
        /// <returns>The answer (string).</returns>
        protected static string AskLine(string question)
        {
            // Set color to cyan, 
            Console.ForegroundColor = ConsoleColor.Cyan;
            // The prompt stays cyan while ReadLine runs, so the text the user types is shown in
            // cyan as well.
            Console.Write(question + " > ");
            // At the end of the input stream ReadLine gives null, so callers must handle a null
            // answer.
            var result = Console.ReadLine();
            Console.ResetColor();
            return result;
        }
    }
}
