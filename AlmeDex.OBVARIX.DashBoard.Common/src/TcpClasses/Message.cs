/*
 * Declares delegates: one maps a string to another, one consumes one.
 */
namespace TcpClasses
{
    public delegate string DelegateMessage(string Reply);


    public delegate void DelegateResponseMessage(string RetMsg);  
    

}
