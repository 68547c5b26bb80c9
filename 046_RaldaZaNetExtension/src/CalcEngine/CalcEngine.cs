namespace RaldaZa.NetExtension.CalcEngine
{
    using System.Collections.Generic;

    public delegate object CalcEngineFunction(List<Expression> parms);

    public interface IValueObject
    {
        object GetValue();
    }

    // 令牌ID
    internal enum TKID
    {
        // comparison operators
        GT,     // >
        LT,     // <
        GE,     // >=
        LE,     // <=
        EQ,     // ==
        NE,     // !=
        // arithmetic operators
        ADD,    // +
        SUB,    // -
        MUL,    // *
        DIV,    // /
        DIVINT, // \
        MOD,    // %
        POWER,  // ^
        // grouping
        OPEN,   // (
        CLOSE,  // )
        // others
        END,    // string terminator
        COMMA,  // ,
        PERIOD, // .
        // tokens that require extra parameters
        ATOM    // atom ( operand, literal, identifier, function )
    }

    // 令牌类型
    internal enum TKTYPE
    {
        /// <summary>
        /// Groups the token ids by precedence class, from comparison up to power.
        /// </summary>
        COMPARE,    // comparison operator
        ADDSUB,     // addition/subtraction operator
        MULDIV,     // multiplication/division operator
        POWER,      // power operator
        GROUP,      // start/end group
        LITERAL,    // numeric or string literal
        IDENTIFIER  // identifier (variables and functions)
    }
}
