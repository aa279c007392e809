/* Stand-in for the SCADA host's runtime process (Movicon), which these machines lack.
 * It only stays alive, so that a process named "movicon" runs while SelviVio, started with a
 * connection string, looks for one. install.sh builds it as /usr/local/bin/movicon (Mono names a
 * process after its executable file); start it with `movicon &`, end it with `kill <its pid>`.
 */
#include <unistd.h>

int main(void)
{
    for (;;)
        pause();
}
