/* Stand-in for Windows' kernel32 under Mono: only SetThreadExecutionState, which TorsaLia calls to
   keep the machine awake during a conversion. It keeps the flags it is given and returns the
   previous ones; it changes nothing on this machine. The build compiles it to libkernel32.so
   beside TorsaLia.exe. */
static unsigned int execution_state = 0;

unsigned int SetThreadExecutionState(unsigned int flags)
{
    unsigned int previous = execution_state;
    execution_state = flags;
    return previous;
}
