/*
 * Joins an optional leading message, the Message of an exception and of every exception in its
 * InnerException chain, and an optional suffix into one string, each on its own line with a blank
 * line before the suffix. With no leading message, the result starts with a line break.
 */
using System;
using System.Text;

namespace FenveTor.AssetManagement.Common
{
    public static class ExceptionMessageBuilder
    {
        public static string GetMessageWithInner(Exception ex)
        {
            return GetMessageWithInner(null, ex);
        }
        public static string GetMessageWithInner(string message, Exception ex)
        {
            return GetMessageWithInner(message, null, ex);
        }
        public static string GetMessageWithInner(string message, string suffixMessage, Exception ex)
        {
            var sb = new StringBuilder(string.IsNullOrEmpty(message) ? string.Empty : message);
            for (Exception exptn = ex; exptn is not null; exptn = exptn.InnerException)
            {
                sb.AppendLine().Append(exptn.Message);
            }
            if (!string.IsNullOrEmpty(suffixMessage))
            {
                sb.AppendLine().AppendLine().Append(suffixMessage);
            }
            return sb.ToString();
        }
    }
}
