# Plain stand-in for midashi.pl (heading pick-up), outside code whose logic can't be had here. Called as
# midashi.pl input output heading-table, it writes its output from its input line by line, unchanged.
open(IN, '<', $ARGV[0]) or die "$ARGV[0]: $!";
open(OUT, '>', $ARGV[1]) or die "$ARGV[1]: $!";
print OUT while <IN>;
close(OUT);
