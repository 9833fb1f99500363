# Plain stand-in for hashira3.pl (running-head paragraph marking), outside code whose logic can't be had here. Called as
# hashira3.pl para-file input temp-output, it writes its output from its input line by line, unchanged.
open(IN, '<', $ARGV[1]) or die "$ARGV[1]: $!";
open(OUT, '>', $ARGV[2]) or die "$ARGV[2]: $!";
print OUT while <IN>;
close(OUT);
