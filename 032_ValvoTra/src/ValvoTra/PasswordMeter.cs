/*
 * Scores a password from 0 to 5 by adding one point for each of five tests: length, mixed case,
 * digits, special characters and a second, longer length limit. Each helper scans a fixed set of
 * characters and stops at the first one that the password contains. Letters count only if they are
 * ASCII a-z or A-Z.
 */
using System;
using Microsoft.VisualBasic.CompilerServices;

namespace ValvoTra
{

    public class PasswordMeter
    {

        public PasswordMeter()
        {
        }

        /// <summary>
        /// The password must not be null, because pwd.Length is read first. For example,
        /// "Abcdef12!" (9 characters) earns one point each for length over 6, mixed case, a digit
        /// and a special character, but none for length over 12, so it scores 4. An empty string
        /// scores 0.
        /// </summary>
        public static int getPasswordStrength(string pwd)
        {
            checked
            {
                int intScore = 0;
                if (pwd.Length > 6)
                {
                    intScore += 1;
                }
                // Both cases are needed for this point, so an all-lowercase password gets nothing
                // here.
                if (containsLowerCase(pwd) && containsUpperCase(pwd))
                {
                    intScore += 1;
                }
                if (containsNumber(pwd))
                {
                    intScore += 1;
                }
                if (containsSpecialChar(pwd))
                {
                    intScore += 1;
                }
                if (pwd.Length > 12)
                {
                    intScore += 1;
                }
                return intScore;
            }
        }

        /// <summary>
        /// Returns true as soon as any character of the fixed special set appears anywhere in s.
        /// Whitespace is not in that set.
        /// </summary>
        private static bool containsSpecialChar(string s)
        {
            string specialChars = ";:-_=+\\|//?^&!.@$£#*()%~<>{}[]\"";
            var matchingChar = default(char);
            var loopTo = specialChars.Length;
            checked
            {
                for (int i = 0; i < loopTo; i++)
                {
                    matchingChar = specialChars[i];
                    if (s.Contains(Conversions.ToString(matchingChar)))
                    {
                        return true;
                    }
                }

                return false;
            }
        }

        private static bool containsNumber(string s)
        {
            string Number = "0123456789";
            var matchingNumber = default(char);
            var loopTo = Number.Length;
            checked
            {
                for (int i = 0; i < loopTo; i++)
                {
                    matchingNumber = Number[i];
                    if (s.Contains(Conversions.ToString(matchingNumber)))
                    {
                        return true;
                    }
                }

                return false;
            }
        }

        private static bool containsLowerCase(string s)
        {
            string s1 = "abcdefghijklmnopqrstuvwxyz";
            var matching = default(char);
            var loopTo = s1.Length;
            checked
            {
                for (int i = 0; i < loopTo; i++)
                {
                    matching = s1[i];
                    if (s.Contains(Conversions.ToString(matching)))
                    {
                        return true;
                    }
                }

                return false;
            }
        }

        private static bool containsUpperCase(string s)
        {
            string s1 = "ABCDEFGHIJKLMNOPQRSTUVWXYZ";
            var matching = default(char);
            var loopTo = s1.Length;
            checked
            {
                for (int i = 0; i < loopTo; i++)
                {
                    matching = s1[i];
                    if (s.Contains(Conversions.ToString(matching)))
                    {
                        return true;
                    }
                }

                return false;
            }
        }
    }
}
