# Plain stand-in for replace3.pl (running-head paragraph replacement), outside code whose logic can't be had here. Called as
# replace3.pl para-file temp-input output [heading-table], it writes its output from its input line by line, unchanged.
open(IN, '<', $ARGV[1]) or die "$ARGV[1]: $!";
open(OUT, '>', $ARGV[2]) or die "$ARGV[2]: $!";
print OUT while <IN>;
close(OUT);
